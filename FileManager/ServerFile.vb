''' <summary>
''' One file of a ServerFolder. It goes on the wire with the tree, under its field names, so these
''' must stay as the clients' ServerFile members name them.
''' </summary>
<Serializable()> _
Public Class ServerFile
#Region "Private Variables"
    Private _FileID As Integer
    Private _FileName As String
    Private _OrigFileName As String
    Private _FullPath As String
    Private _URLPath As String
    Private _Size As Long
    Private _CreationDate As Date
    Private _ModifiedDate As Date
#End Region

#Region "Constructors"
    Public Sub New()
    End Sub
    Public Sub New(ByVal thisfile As IO.FileInfo)
        Me._FileID = thisfile.GetHashCode()
        Me._FileName = thisfile.Name
        Me._OrigFileName = thisfile.Name
        ' The folder that holds the file, not the file's own path.
        Me._FullPath = thisfile.DirectoryName
        ' That folder relative to FileTree.PathName, ready for the file name: "C:\site\docs\img"
        ' becomes "docs/img/", and a file in the root folder itself gets "".
        Me._URLPath = (thisfile.DirectoryName.Replace(FileTree.PathName, "").Replace("\", "/") & "/").TrimStart("/"c)
        Me._Size = thisfile.Length
        Me._CreationDate = thisfile.CreationTime
        Me._ModifiedDate = thisfile.LastWriteTime
    End Sub
#End Region

#Region "Public Properties"
    Public ReadOnly Property FileName() As String
        Get
            Return _FileName
        End Get
    End Property
    Public ReadOnly Property FullPath() As String
        Get
            Return _FullPath
        End Get
    End Property
    Public ReadOnly Property URLPath() As String
        Get
            Return _URLPath
        End Get
    End Property
#End Region

End Class
