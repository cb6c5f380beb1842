''' <summary>
''' Each folder change has an -ing and an -ed handler, and each one takes its own argument type.
''' </summary>
Public Delegate Sub FolderAddedEventHandler(ByVal sender As Object, ByVal args As FolderAddedEventArgs)
Public Delegate Sub FolderAddingEventHandler(ByVal sender As Object, ByVal args As FolderAddingEventArgs)
Public Delegate Sub FolderUpdatedEventHandler(ByVal sender As Object, ByVal args As FolderUpdatedEventArgs)
Public Delegate Sub FolderUpdatingEventHandler(ByVal sender As Object, ByVal args As FolderUpdatingEventArgs)
Public Delegate Sub FolderDeletedEventHandler(ByVal sender As Object, ByVal args As FolderDeletedEventArgs)
Public Delegate Sub FolderDeletingEventHandler(ByVal sender As Object, ByVal args As FolderDeletingEventArgs)

''' <summary>
''' File handlers cover only updates and deletes; there is no file-added handler, unlike folders.
''' </summary>
Public Delegate Sub FileUpdatedEventHandler(ByVal sender As Object, ByVal args As FileUpdatedEventArgs)
Public Delegate Sub FileUpdatingEventHandler(ByVal sender As Object, ByVal args As FileUpdatingEventArgs)
Public Delegate Sub FileDeletedEventHandler(ByVal sender As Object, ByVal args As FileDeletedEventArgs)
Public Delegate Sub FileDeletingEventHandler(ByVal sender As Object, ByVal args As FileDeletingEventArgs)

''' <summary>
''' The site's root folder, which URL paths are relative to, and the trees read under it. A tree
''' is read from disk once and kept until Reset.
''' </summary>
Public Class FileTree
    Public Shared Property PathName() As String

    Private Shared ReadOnly _Trees As New Dictionary(Of String, ServerFolder)

    ''' <summary>
    ''' The folder thispath\thisname with everything under it, as kept since the last Reset.
    ''' </summary>
    Public Shared Function GetTree(ByVal thispath As String, ByVal thisname As String) As ServerFolder
        Dim key As String = IO.Path.Combine(thispath, thisname)
        SyncLock _Trees
            If Not _Trees.ContainsKey(key) Then
                _Trees(key) = New ServerFolder(thispath, thisname, 0)
            End If
            Return _Trees(key)
        End SyncLock
    End Function

    ''' <summary>
    ''' Drops the kept trees, so the next read comes from disk.
    ''' </summary>
    Public Shared Sub Reset()
        SyncLock _Trees
            _Trees.Clear()
        End SyncLock
    End Sub
End Class
