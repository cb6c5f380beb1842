''' <summary>
''' The service behind FileManagerService.svc. Paths and names come in pairs that name one folder
''' (path\name), or one file in a folder. Each change raises its -ing event before and its -ed event
''' after, and drops the kept trees so that the next read shows it.
''' </summary>
Public Class FileManagerService
    Implements IFileManagerService

#Region " Events "
    ''' <summary>
    ''' Each -ing event is raised before the disk change and each -ed event after it. So if the
    ''' change throws, the -ed event never fires and FileTree.Reset is skipped. A handler that
    ''' throws from an -ing event stops the change in the same way.
    ''' </summary>
    Public Event FolderAdding As FolderAddingEventHandler Implements IFileManagerService.FolderAdding
    Public Event FolderAdded As FolderAddedEventHandler Implements IFileManagerService.FolderAdded
    Public Event FolderDeleting As FolderDeletingEventHandler Implements IFileManagerService.FolderDeleting
    Public Event FolderDeleted As FolderDeletedEventHandler Implements IFileManagerService.FolderDeleted
    Public Event FolderUpdating As FolderUpdatingEventHandler Implements IFileManagerService.FolderUpdating
    Public Event FolderUpdated As FolderUpdatedEventHandler Implements IFileManagerService.FolderUpdated
    Public Event FileDeleting As FileDeletingEventHandler Implements IFileManagerService.FileDeleting
    Public Event FileDeleted As FileDeletedEventHandler Implements IFileManagerService.FileDeleted
    Public Event FileUpdating As FileUpdatingEventHandler Implements IFileManagerService.FileUpdating
    Public Event FileUpdated As FileUpdatedEventHandler Implements IFileManagerService.FileUpdated
#End Region

#Region " Operations "

    ''' <summary>
    ''' Builds a new ServerFolder for FolderPath\FolderName with a third argument of 0 and hands
    ''' back only its SubFolders list. GetFiles below does the same and hands back Files instead.
    ''' </summary>
    Public Function GetFolders(ByVal FolderPath As String, ByVal FolderName As String) As List(Of ServerFolder) Implements IFileManagerService.GetFolders
        Return New ServerFolder(FolderPath, FolderName, 0).SubFolders
    End Function

    Public Function AddFolder(ByVal FolderPath As String, ByVal Foldername As String) As String Implements IFileManagerService.AddFolder
        RaiseEvent FolderAdding(Me, New FolderAddingEventArgs(FolderPath, Foldername))
        ' CreateDirectory also creates any parent folders that do not exist yet, and it does not
        ' throw when the folder is already there. So adding the same name twice still raises both
        ' events and reports the folder as added.
        IO.Directory.CreateDirectory(IO.Path.Combine(FolderPath, Foldername))
        FileTree.Reset()
        RaiseEvent FolderAdded(Me, New FolderAddedEventArgs(FolderPath, Foldername))
        Return "Folder " & Foldername & " added"
    End Function

    Public Function DeleteFolder(ByVal FolderPath As String, ByVal Foldername As String) As String Implements IFileManagerService.DeleteFolder
        RaiseEvent FolderDeleting(Me, New FolderDeletingEventArgs(FolderPath, Foldername))
        ' The True flag deletes the folder together with all its files and subfolders. A folder
        ' that does not exist throws before the tree is reset.
        IO.Directory.Delete(IO.Path.Combine(FolderPath, Foldername), True)
        FileTree.Reset()
        RaiseEvent FolderDeleted(Me, New FolderDeletedEventArgs(FolderPath, Foldername))
        Return "Folder " & Foldername & " deleted"
    End Function

    ''' <summary>
    ''' Renames the folder, moves it, or both.
    ''' </summary>
    Public Function UpdateFolder(ByVal OrigFolderPath As String, ByVal OrigFolderName As String, ByVal NewFolderPath As String, ByVal NewFolderName As String) As String Implements IFileManagerService.UpdateFolder
        RaiseEvent FolderUpdating(Me, New FolderUpdatingEventArgs(OrigFolderPath, OrigFolderName, NewFolderPath, NewFolderName))
        ' Directory.Move throws if the target already exists. Example: (C:\site\docs, img,
        ' C:\site, pics) moves docs\img up one level and renames it pics. The reply names only img
        ' and pics, not the paths.
        IO.Directory.Move(IO.Path.Combine(OrigFolderPath, OrigFolderName), IO.Path.Combine(NewFolderPath, NewFolderName))
        FileTree.Reset()
        RaiseEvent FolderUpdated(Me, New FolderUpdatedEventArgs(OrigFolderPath, OrigFolderName, NewFolderPath, NewFolderName))
        Return "Folder " & OrigFolderName & " updated to " & NewFolderName
    End Function

    Public Function GetFiles(ByVal FilePath As String, ByVal FileName As String) As List(Of ServerFile) Implements IFileManagerService.GetFiles
        Return New ServerFolder(FilePath, FileName, 0).Files
    End Function

    Public Function DeleteFile(ByVal FilePath As String, ByVal FileName As String) As String Implements IFileManagerService.DeleteFile
        RaiseEvent FileDeleting(Me, New FileDeletingEventArgs(FilePath, FileName))
        ' File.Delete does not throw for a file that is not there, only for a folder that is not
        ' there. So a name that is already gone still raises both events and is reported as
        ' deleted.
        IO.File.Delete(IO.Path.Combine(FilePath, FileName))
        FileTree.Reset()
        RaiseEvent FileDeleted(Me, New FileDeletedEventArgs(FilePath, FileName))
        Return "File " & FileName & " deleted"
    End Function

    ''' <summary>
    ''' Renames the file, moves it to another folder, or both.
    ''' </summary>
    Public Function UpdateFile(ByVal OrigFolderPath As String, ByVal OrigFileName As String, ByVal NewFolderPath As String, ByVal NewFileName As String) As String Implements IFileManagerService.UpdateFile
        RaiseEvent FileUpdating(Me, New FileUpdatingEventArgs(OrigFolderPath, OrigFileName, NewFolderPath, NewFileName))
        ' File.Move never overwrites: an existing target file throws IOException and nothing on
        ' disk changes.
        IO.File.Move(IO.Path.Combine(OrigFolderPath, OrigFileName), IO.Path.Combine(NewFolderPath, NewFileName))
        FileTree.Reset()
        RaiseEvent FileUpdated(Me, New FileUpdatedEventArgs(OrigFolderPath, OrigFileName, NewFolderPath, NewFileName))
        Return "File " & OrigFileName & " updated to " & NewFileName
    End Function

#End Region

#Region " Other Functions "

    Public Function GetAllFileNames(ByVal baseDir As String) As String() Implements IFileManagerService.GetAllFileNames
        ' Searches baseDir and every folder below it but keeps only the bare names. Two files
        ' named a.txt in different folders therefore give a.txt twice, with nothing to tell where
        ' either one is.
        Return IO.Directory.GetFiles(baseDir, "*", IO.SearchOption.AllDirectories).Select(Function(f) IO.Path.GetFileName(f)).ToArray()
    End Function

    Public Function GetFileTreeDomainAndTypeAndSubType(ByVal domain As String, ByVal typePath As String, ByVal subTypePath As String) As List(Of ServerFolder) Implements IFileManagerService.GetFileTreeDomainAndTypeAndSubType
        ' The arguments nest under FileTree.PathName: domain a, typePath b and subTypePath c ask
        ' GetTree for the folder c inside PathName\a\b. Path.Combine drops the parts before any
        ' rooted argument. Each of these tree methods wraps its one tree in a list.
        Return New List(Of ServerFolder) From {FileTree.GetTree(IO.Path.Combine(FileTree.PathName, domain, typePath), subTypePath)}
    End Function

    Public Function GetFileTreeDomainAndType(ByVal domain As String, ByVal typePath As String) As List(Of ServerFolder) Implements IFileManagerService.GetFileTreeDomainAndType
        Return New List(Of ServerFolder) From {FileTree.GetTree(IO.Path.Combine(FileTree.PathName, domain), typePath)}
    End Function

    Public Function GetFileTreeDomain(ByVal domain As String) As List(Of ServerFolder) Implements IFileManagerService.GetFileTreeDomain
        Return New List(Of ServerFolder) From {FileTree.GetTree(FileTree.PathName, domain)}
    End Function

    ''' <summary>
    ''' The root folder itself, whose subfolders are the top of the tree.
    ''' </summary>
    Public Function GetFileTreeAll() As List(Of ServerFolder) Implements IFileManagerService.GetFileTreeAll
        ' GetTree takes a parent path and a name, so the root is split into both: a PathName of
        ' C:\site gives C:\ and site.
        Return New List(Of ServerFolder) From {FileTree.GetTree(IO.Path.GetDirectoryName(FileTree.PathName), IO.Path.GetFileName(FileTree.PathName))}
    End Function

    Public Function Reset() As Boolean Implements IFileManagerService.Reset
        ' The reply is always True and carries no other result.
        FileTree.Reset()
        Return True
    End Function

#End Region

End Class
