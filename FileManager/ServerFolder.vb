' Builds an in-memory snapshot of one directory on disk and everything under it. The constructor
' recurses depth-first, creating a child ServerFolder for each subdirectory and a ServerFile for
' each file that passes the filter, then records ids, names, paths and dates. FileTree.GetTree
' builds the root with ParentID 0 and caches it until Reset. SubFolders and Files create their
' lists on first read, so the constructor can add to them without setting them up first.
Imports Microsoft.VisualBasic

<Serializable()> _
Public Class ServerFolder
#Region "Private Variables"
    Private _ParentFolderID As Integer
    Private _FolderID As Integer
    Private _FolderName As String
    Private _OrigFolderName As String
    Private _FullPath As String
    Private _URLPath As String
    Private _CreationDate As Date
    Private _ModifiedDate As Date
    Private _SubFolders As List(Of ServerFolder)
    Private _Files As List(Of ServerFile)
#End Region

#Region "Constructors"
    ''' <summary>
    ''' Leaves every field at its default; the lists appear only when SubFolders or Files is first
    ''' read.
    ''' </summary>
    Public Sub New()
    End Sub
    Public Sub New(ByVal thispath As String, ByVal thisname As String, _
                   ByVal ParentID As Integer)

        Dim CurrentFolder As New IO.DirectoryInfo(IO.Path.Combine(thispath, thisname))
        Dim subFolder As IO.DirectoryInfo
        For Each subFolder In CurrentFolder.GetDirectories()
            ' The child's ParentFolderID is the hash of the same CurrentFolder object that becomes
            ' this folder's FolderID below, so a child's ParentFolderID matches its parent's
            ' FolderID.
            SubFolders.Add(New ServerFolder(CurrentFolder.FullName, _
                           subFolder.Name, CurrentFolder.GetHashCode()))
        Next
        Dim currFile As IO.FileInfo
        For Each currFile In CurrentFolder.GetFiles()
            ' Skips files marked hidden, system or temporary, and any file named thumbs.db in any
            ' letter case.
            If ((Not currFile.Attributes.HasFlag(IO.FileAttributes.Hidden)) _
                And (Not currFile.Attributes.HasFlag(IO.FileAttributes.System)) _
                And (Not currFile.Attributes.HasFlag(IO.FileAttributes.Temporary)) _
                And (Not (currFile.Name.ToLower() = "thumbs.db"))) Then
                Me.Files.Add(New ServerFile(currFile))
            End If
        Next
        Me._ParentFolderID = ParentID
        Me._FolderID = CurrentFolder.GetHashCode()
        Me._FolderName = CurrentFolder.Name
        Me._OrigFolderName = CurrentFolder.Name
        ' FullPath and URLPath describe thispath, the containing path, not the combined path of
        ' this folder.
        Me._FullPath = thispath
        ' Removes every occurrence of FileTree.PathName and turns backslashes into slashes, so
        ' PathName "C:\site" and thispath "C:\site\docs\img" give "/docs/img". PathName must be
        ' set first, since String.Replace rejects Nothing.
        Me._URLPath = thispath.Replace(FileTree.PathName, "").Replace("\", "/")
        Me._CreationDate = CurrentFolder.CreationTime
        Me._ModifiedDate = CurrentFolder.LastWriteTime

    End Sub
#End Region

#Region "Public Properties"
    Public Property ParentFolderID() As Integer
        Set(ByVal Value As Integer)
            _ParentFolderID = Value
        End Set
        Get
            Return _ParentFolderID
        End Get
    End Property
    ''' <summary>
    ''' Private, so it is set only by the constructor.
    ''' </summary>
    Private Property FolderID() As Integer
        Set(ByVal Value As Integer)
            _FolderID = Value
        End Set
        Get
            Return _FolderID
        End Get
    End Property
    Public Property FolderName() As String
        Set(ByVal Value As String)
            _FolderName = Value
        End Set
        Get
            Return _FolderName
        End Get
    End Property
    Public Property OrigFolderName() As String
        Set(ByVal Value As String)
            _OrigFolderName = Value
        End Set
        Get
            Return _OrigFolderName
        End Get
    End Property
    Public Property FullPath() As String
        Set(ByVal Value As String)
            _FullPath = Value
        End Set
        Get
            Return _FullPath
        End Get
    End Property
    Public Property URLPath() As String
        Set(ByVal Value As String)
            _URLPath = Value
        End Set
        Get
            Return _URLPath
        End Get
    End Property
    Public Property CreationDate() As Date
        Set(ByVal Value As Date)
            _CreationDate = Value
        End Set
        Get
            Return _CreationDate
        End Get
    End Property
    Public Property ModifiedDate() As Date
        Set(ByVal Value As Date)
            _ModifiedDate = Value
        End Set
        Get
            Return _ModifiedDate
        End Get
    End Property

    Public Property SubFolders() As List(Of ServerFolder)
        Set(ByVal value As List(Of ServerFolder))
            _SubFolders = value
        End Set
        Get
            ' Lazy creation means this getter never returns Nothing, even after the list is set to
            ' Nothing.
            If _SubFolders Is Nothing Then
                _SubFolders = New List(Of ServerFolder)
            End If
            Return _SubFolders
        End Get
    End Property

    Public Property Files() As List(Of ServerFile)
        Set(ByVal value As List(Of ServerFile))
            _Files = value
        End Set
        Get
            ' Same lazy creation as SubFolders.
            If _Files Is Nothing Then
                _Files = New List(Of ServerFile)
            End If
            Return _Files
        End Get
    End Property
#End Region


End Class
