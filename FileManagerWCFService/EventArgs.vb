' Carries the string values handed to handlers of the folder and file change delegates, one class
' per delegate: folder add, update and delete, and file update and delete, each in a before-step
' form (names ending in -ing) and an after-step form (ending in -ed). Each class only stores
' values; none checks, trims or joins them, and none derives from System.EventArgs. Values arrive
' through the positional constructor or by setting properties after the empty constructor, and
' every property stays writable afterwards, so any holder of the same instance sees a change
' another holder makes.
Imports Microsoft.VisualBasic
Imports System

''' <summary>
''' Holds a folder path and a new folder name as two separate strings that are never combined here,
''' so a handler that wants one full path must join them itself.
''' </summary>
Public Class FolderAddingEventArgs
    Private _OrigFolderPath As String
    ''' <summary>
    ''' Declared without an access modifier, so it is Public; it reads and writes the private field
    ''' with no check, and after the empty constructor it returns Nothing until set.
    ''' </summary>
    Property OrigFolderPath() As String
        Get
            Return _OrigFolderPath
        End Get
        Set(ByVal value As String)
            _OrigFolderPath = value
        End Set
    End Property

    Private _NewFolderName As String
    Property NewFolderName() As String
        Get
            Return _NewFolderName
        End Get
        Set(ByVal value As String)
            _NewFolderName = value
        End Set
    End Property

    ''' <summary>
    ''' Empty Constructor
    ''' </summary>
    Public Sub New()

    End Sub

    ''' <summary>
    ''' Constructor
    ''' </summary>
    Public Sub New(OrigFolderPath_ As String, NewFolderName_ As String)
        ' Both parameters are String and positional, so swapped arguments still compile:
        ' New("Docs", "Reports") gives OrigFolderPath "Docs" and NewFolderName "Reports", while
        ' New("Reports", "Docs") silently reverses them.
        _OrigFolderPath = OrigFolderPath_
        _NewFolderName = NewFolderName_
    End Sub
End Class

''' <summary>
''' Same two members as FolderAddingEventArgs but a separate type, so an instance of one cannot be
''' passed to the delegate expecting the other; moving values across means copying each property.
''' </summary>
Public Class FolderAddedEventArgs
    Private _OrigFolderPath As String
    Property OrigFolderPath() As String
        Get
            Return _OrigFolderPath
        End Get
        Set(ByVal value As String)
            _OrigFolderPath = value
        End Set
    End Property

    Private _NewFolderName As String
    Property NewFolderName() As String
        Get
            Return _NewFolderName
        End Get
        Set(ByVal value As String)
            _NewFolderName = value
        End Set
    End Property

    ''' <summary>
    ''' Empty Constructor
    ''' </summary>
    Public Sub New()

    End Sub

    ''' <summary>
    ''' Constructor
    ''' </summary>
    Public Sub New(OrigFolderPath_ As String, NewFolderName_ As String)
        _OrigFolderPath = OrigFolderPath_
        _NewFolderName = NewFolderName_
    End Sub
End Class

''' <summary>
''' Carries both the original and the new folder-and-name pairs; nothing here requires the new
''' values to differ from the original ones, so an update to identical values is stored as given.
''' </summary>
Public Class FolderUpdatingEventArgs
    Private _OrigFolderPath As String
    Property OrigFolderPath() As String
        Get
            Return _OrigFolderPath
        End Get
        Set(ByVal value As String)
            _OrigFolderPath = value
        End Set
    End Property

    Private _OrigFileName As String
    Property OrigFileName() As String
        Get
            Return _OrigFileName
        End Get
        Set(ByVal value As String)
            _OrigFileName = value
        End Set
    End Property

    Private _NewFolderPath As String
    Property NewFolderPath() As String
        Get
            Return _NewFolderPath
        End Get
        Set(ByVal value As String)
            _NewFolderPath = value
        End Set
    End Property

    Private _NewFileName As String
    Property NewFileName() As String
        Get
            Return _NewFileName
        End Get
        Set(ByVal value As String)
            _NewFileName = value
        End Set
    End Property

    ''' <summary>
    ''' Empty Constructor
    ''' </summary>
    Public Sub New()

    End Sub

    ''' <summary>
    ''' Parameter order is original folder, original name, new folder, new name; New("A", "x", "B",
    ''' "y") sets OrigFolderPath A, OrigFileName x, NewFolderPath B and NewFileName y, and because
    ''' all four are String any reordering compiles without warning.
    ''' </summary>
    Public Sub New(OrigFolderPath_ As String, OrigFileName_ As String, NewFolderPath_ As String, NewFileName_ As String)
        _OrigFolderPath = OrigFolderPath_
        _OrigFileName = OrigFileName_
        _NewFolderPath = NewFolderPath_
        _NewFileName = NewFileName_
    End Sub
End Class

''' <summary>
''' Mirrors FolderUpdatingEventArgs member for member, but the values are not linked to any earlier
''' Updating instance, so whoever builds it must pass all four values again.
''' </summary>
Public Class FolderUpdatedEventArgs
    Private _OrigFolderPath As String
    Property OrigFolderPath() As String
        Get
            Return _OrigFolderPath
        End Get
        Set(ByVal value As String)
            _OrigFolderPath = value
        End Set
    End Property

    Private _OrigFileName As String
    Property OrigFileName() As String
        Get
            Return _OrigFileName
        End Get
        Set(ByVal value As String)
            _OrigFileName = value
        End Set
    End Property

    Private _NewFolderPath As String
    Property NewFolderPath() As String
        Get
            Return _NewFolderPath
        End Get
        Set(ByVal value As String)
            _NewFolderPath = value
        End Set
    End Property

    Private _NewFileName As String
    Property NewFileName() As String
        Get
            Return _NewFileName
        End Get
        Set(ByVal value As String)
            _NewFileName = value
        End Set
    End Property

    ''' <summary>
    ''' Empty Constructor
    ''' </summary>
    Public Sub New()

    End Sub

    ''' <summary>
    ''' Takes the same argument order as the FolderUpdatingEventArgs constructor, so the four values
    ''' can be forwarded from one to the other unchanged.
    ''' </summary>
    Public Sub New(OrigFolderPath_ As String, OrigFileName_ As String, NewFolderPath_ As String, NewFileName_ As String)
        _OrigFolderPath = OrigFolderPath_
        _OrigFileName = OrigFileName_
        _NewFolderPath = NewFolderPath_
        _NewFileName = NewFileName_
    End Sub
End Class

''' <summary>
''' Only the original values are stored, since a delete has no new path or name; the empty
''' constructor leaves both as Nothing.
''' </summary>
Public Class FolderDeletingEventArgs
    Private _OrigFolderPath As String
    Property OrigFolderPath() As String
        Get
            Return _OrigFolderPath
        End Get
        Set(ByVal value As String)
            _OrigFolderPath = value
        End Set
    End Property

    Private _OrigFileName As String
    Property OrigFileName() As String
        Get
            Return _OrigFileName
        End Get
        Set(ByVal value As String)
            _OrigFileName = value
        End Set
    End Property

    ''' <summary>
    ''' Empty Constructor
    ''' </summary>
    Public Sub New()

    End Sub

    ''' <summary>
    ''' Constructor
    ''' </summary>
    Public Sub New(OrigFolderPath_ As String, OrigFileName_ As String)
        _OrigFolderPath = OrigFolderPath_
        _OrigFileName = OrigFileName_
    End Sub
End Class

''' <summary>
''' A separate type from FolderDeletingEventArgs with the same two members, so values must be copied
''' across property by property.
''' </summary>
Public Class FolderDeletedEventArgs
    Private _OrigFolderPath As String
    Property OrigFolderPath() As String
        Get
            Return _OrigFolderPath
        End Get
        Set(ByVal value As String)
            _OrigFolderPath = value
        End Set
    End Property

    Private _OrigFileName As String
    Property OrigFileName() As String
        Get
            Return _OrigFileName
        End Get
        Set(ByVal value As String)
            _OrigFileName = value
        End Set
    End Property

    ''' <summary>
    ''' Empty Constructor
    ''' </summary>
    Public Sub New()

    End Sub

    ''' <summary>
    ''' Constructor
    ''' </summary>
    Public Sub New(OrigFolderPath_ As String, OrigFileName_ As String)
        _OrigFolderPath = OrigFolderPath_
        _OrigFileName = OrigFileName_
    End Sub
End Class

''' <summary>
''' File counterpart of FolderUpdatingEventArgs with the same four strings; a change of folder, of
''' name, or of both is recorded the same way and nothing marks which one happened, so a handler
''' must compare the Orig and New values: with OrigFileName "a.txt", NewFileName "a.txt" and
''' different folder paths, only the folder changed.
''' </summary>
Public Class FileUpdatingEventArgs
    Private _OrigFolderPath As String
    Property OrigFolderPath() As String
        Get
            Return _OrigFolderPath
        End Get
        Set(ByVal value As String)
            _OrigFolderPath = value
        End Set
    End Property

    Private _OrigFileName As String
    Property OrigFileName() As String
        Get
            Return _OrigFileName
        End Get
        Set(ByVal value As String)
            _OrigFileName = value
        End Set
    End Property

    Private _NewFolderPath As String
    Property NewFolderPath() As String
        Get
            Return _NewFolderPath
        End Get
        Set(ByVal value As String)
            _NewFolderPath = value
        End Set
    End Property

    Private _NewFileName As String
    Property NewFileName() As String
        Get
            Return _NewFileName
        End Get
        Set(ByVal value As String)
            _NewFileName = value
        End Set
    End Property

    ''' <summary>
    ''' Empty Constructor
    ''' </summary>
    Public Sub New()

    End Sub

    ''' <summary>
    ''' Constructor
    ''' </summary>
    Public Sub New(OrigFolderPath_ As String, OrigFileName_ As String, NewFolderPath_ As String, NewFileName_ As String)
        ' Assigns straight to the fields, so Nothing or empty strings pass through unchanged and
        ' later reads return exactly what was given.
        _OrigFolderPath = OrigFolderPath_
        _OrigFileName = OrigFileName_
        _NewFolderPath = NewFolderPath_
        _NewFileName = NewFileName_
    End Sub
End Class

''' <summary>
''' Same shape as FileUpdatingEventArgs; as with every pair here, the two instances are independent
''' objects.
''' </summary>
Public Class FileUpdatedEventArgs
    Private _OrigFolderPath As String
    Property OrigFolderPath() As String
        Get
            Return _OrigFolderPath
        End Get
        Set(ByVal value As String)
            _OrigFolderPath = value
        End Set
    End Property

    Private _OrigFileName As String
    Property OrigFileName() As String
        Get
            Return _OrigFileName
        End Get
        Set(ByVal value As String)
            _OrigFileName = value
        End Set
    End Property

    Private _NewFolderPath As String
    Property NewFolderPath() As String
        Get
            Return _NewFolderPath
        End Get
        Set(ByVal value As String)
            _NewFolderPath = value
        End Set
    End Property

    Private _NewFileName As String
    Property NewFileName() As String
        Get
            Return _NewFileName
        End Get
        Set(ByVal value As String)
            _NewFileName = value
        End Set
    End Property

    ''' <summary>
    ''' Empty Constructor
    ''' </summary>
    Public Sub New()

    End Sub

    ''' <summary>
    ''' Constructor
    ''' </summary>
    Public Sub New(OrigFolderPath_ As String, OrigFileName_ As String, NewFolderPath_ As String, NewFileName_ As String)
        _OrigFolderPath = OrigFolderPath_
        _OrigFileName = OrigFileName_
        _NewFolderPath = NewFolderPath_
        _NewFileName = NewFileName_
    End Sub
End Class

''' <summary>
''' Stores only the folder path and file name of the file being deleted, with no new values.
''' </summary>
Public Class FileDeletingEventArgs
    Private _OrigFolderPath As String
    Property OrigFolderPath() As String
        Get
            Return _OrigFolderPath
        End Get
        Set(ByVal value As String)
            _OrigFolderPath = value
        End Set
    End Property

    Private _OrigFileName As String
    Property OrigFileName() As String
        Get
            Return _OrigFileName
        End Get
        Set(ByVal value As String)
            _OrigFileName = value
        End Set
    End Property

    ''' <summary>
    ''' Empty Constructor
    ''' </summary>
    Public Sub New()

    End Sub

    ''' <summary>
    ''' Constructor
    ''' </summary>
    Public Sub New(OrigFolderPath_ As String, OrigFileName_ As String)
        _OrigFolderPath = OrigFolderPath_
        _OrigFileName = OrigFileName_
    End Sub
End Class

''' <summary>
''' Same two members as FileDeletingEventArgs, kept as a distinct type for the FileDeletedEvent
''' delegate.
''' </summary>
Public Class FileDeletedEventArgs
    Private _OrigFolderPath As String
    Property OrigFolderPath() As String
        Get
            Return _OrigFolderPath
        End Get
        Set(ByVal value As String)
            _OrigFolderPath = value
        End Set
    End Property

    Private _OrigFileName As String
    Property OrigFileName() As String
        Get
            Return _OrigFileName
        End Get
        Set(ByVal value As String)
            _OrigFileName = value
        End Set
    End Property

    ''' <summary>
    ''' Empty Constructor
    ''' </summary>
    Public Sub New()

    End Sub

    ''' <summary>
    ''' Constructor
    ''' </summary>
    Public Sub New(OrigFolderPath_ As String, OrigFileName_ As String)
        ' Plain assignment in the same order as the parameters, with no null or empty check.
        _OrigFolderPath = OrigFolderPath_
        _OrigFileName = OrigFileName_
    End Sub
End Class
