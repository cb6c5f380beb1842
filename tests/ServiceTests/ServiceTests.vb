<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Module Served
    ''' <summary>
    ''' A new site as the in-process service's root, with nothing kept from another test.
    ''' </summary>
    Public Function Serve() As String
        ' FileTree is set through the type, so this root is shared by every test, and the assembly
        ' attribute above keeps tests from running in parallel and swapping roots under one
        ' another. The path is set before Reset, so the reset starts from this test's new site.
        FileTree.PathName = Site.Make()
        FileTree.Reset()
        Return FileTree.PathName
    End Function

    Public Function ServiceClient(ByVal server As WebServerFixture) As SLFileManager.Web.FileManagerServiceReference.FileManagerServiceClient
        Return New SLFileManager.Web.FileManagerServiceReference.FileManagerServiceClient(New ServiceModel.BasicHttpBinding(), New ServiceModel.EndpointAddress(server.Address & "FileManagerService.svc"))
    End Function
End Module

''' <summary>
''' The service's jobs through FileManagerService, the class WebServer hosts, on a site made for each
''' test.
''' </summary>
Public Class ServiceJobTests
    ''' <summary>
    ''' xUnit builds a new instance for each test, and fields start in declaration order, so each
    ''' test gets a fresh site before _Service is created.
    ''' </summary>
    Private ReadOnly _Root As String = Serve()
    Private ReadOnly _Service As New FileManagerService()

    ''' <summary>
    ''' The names are sorted before joining, so comparisons do not depend on directory listing
    ''' order; for example, other and dom become "dom,other".
    ''' </summary>
    Private Function Names(ByVal folders As IEnumerable(Of ServerFolder)) As String
        Return String.Join(",", folders.Select(Function(f) f.FolderName).OrderBy(Function(n) n))
    End Function

    <Fact>
    Public Sub WholeTreeIsTheRootWithItsFolders()
        Dim root As ServerFolder = _Service.GetFileTreeAll().Single()
        Assert.Equal(Path.GetFileName(_Root), root.FolderName)
        Assert.Equal("dom,other", Names(root.SubFolders))
        Assert.Equal("top.txt", root.Files.Single().FileName)
    End Sub

    <Fact>
    Public Sub TreesOfDomainTypeAndSubType()
        ' A returned folder's FullPath is the folder that holds it. That is the root for dom and
        ' root\dom\type for sub.
        Dim dom As ServerFolder = _Service.GetFileTreeDomain("dom").Single()
        Assert.Equal("dom", dom.FolderName)
        Assert.Equal(_Root, dom.FullPath)
        Assert.Equal("type", dom.SubFolders.Single().FolderName)
        Dim type As ServerFolder = _Service.GetFileTreeDomainAndType("dom", "type").Single()
        Assert.Equal("b.jpg", type.Files.Single().FileName)
        Dim subType As ServerFolder = _Service.GetFileTreeDomainAndTypeAndSubType("dom", "type", "sub").Single()
        Assert.Equal(Path.Combine(_Root, "dom", "type"), subType.FullPath)
        Assert.Equal("c.pdf", subType.Files.Single().FileName)
    End Sub

    <Fact>
    Public Sub FoldersFilesAndAllFileNames()
        Assert.Equal("sub", Names(_Service.GetFolders(Path.Combine(_Root, "dom"), "type")))
        Assert.Equal("b.jpg", _Service.GetFiles(Path.Combine(_Root, "dom"), "type").Single().FileName)
        ' .hidden is still left out after being made read-only. GetAllFileNames walks the
        ' subfolders too and keeps .hidden and Thumbs.db. Ordinal order puts "." before "T" before
        ' lowercase.
        File.SetAttributes(Path.Combine(_Root, "dom", ".hidden"), FileAttributes.ReadOnly)
        Assert.Equal("a.txt", _Service.GetFiles(_Root, "dom").Single().FileName)
        Assert.Equal({".hidden", "Thumbs.db", "a.txt", "b.jpg", "c.pdf"}, _Service.GetAllFileNames(Path.Combine(_Root, "dom")).OrderBy(Function(n) n, StringComparer.Ordinal))
    End Sub

    <Fact>
    Public Sub AddAndDeleteFolder()
        Assert.Equal("Folder new added", _Service.AddFolder(Path.Combine(_Root, "other"), "new"))
        Assert.True(Directory.Exists(Path.Combine(_Root, "other", "new")))
        Assert.Equal("Folder dom deleted", _Service.DeleteFolder(_Root, "dom"))
        Assert.False(Directory.Exists(Path.Combine(_Root, "dom")))
    End Sub

    <Fact>
    Public Sub RenameAndMoveFolder()
        ' A rename inside the same parent moves the folder's contents with it. The message that
        ' follows names only the old and new folder names, not their paths.
        _Service.UpdateFolder(Path.Combine(_Root, "dom"), "type", Path.Combine(_Root, "dom"), "kind")
        Assert.True(File.Exists(Path.Combine(_Root, "dom", "kind", "b.jpg")))
        Assert.Equal("Folder kind updated to kind", _Service.UpdateFolder(Path.Combine(_Root, "dom"), "kind", Path.Combine(_Root, "other"), "kind"))
        Assert.True(File.Exists(Path.Combine(_Root, "other", "kind", "sub", "c.pdf")))
    End Sub

    <Fact>
    Public Sub DeleteRenameAndMoveFile()
        Assert.Equal("File top.txt deleted", _Service.DeleteFile(_Root, "top.txt"))
        Assert.False(File.Exists(Path.Combine(_Root, "top.txt")))
        Assert.Equal("File a.txt updated to z.txt", _Service.UpdateFile(Path.Combine(_Root, "dom"), "a.txt", Path.Combine(_Root, "dom"), "z.txt"))
        _Service.UpdateFile(Path.Combine(_Root, "dom"), "z.txt", Path.Combine(_Root, "other"), "z.txt")
        ' Site writes each file's relative path as its content, so "dom/a.txt" proves this is the
        ' same file after both the rename and the move.
        Assert.Equal("dom/a.txt", File.ReadAllText(Path.Combine(_Root, "other", "z.txt")))
    End Sub

    <Fact>
    Public Sub ResetShowsWhatChangedBehindTheService_OwnChangesShowWithoutIt()
        ' The first call builds the tree, and later calls keep returning it. A folder made
        ' directly on disk does not appear until Reset, but AddFolder updates the tree itself.
        Assert.Equal("dom,other", Names(_Service.GetFileTreeAll()(0).SubFolders))
        Directory.CreateDirectory(Path.Combine(_Root, "behind"))
        Assert.Equal("dom,other", Names(_Service.GetFileTreeAll()(0).SubFolders))
        Assert.True(_Service.Reset())
        Assert.Equal("behind,dom,other", Names(_Service.GetFileTreeAll()(0).SubFolders))
        _Service.AddFolder(_Root, "own")
        Assert.Equal("behind,dom,other,own", Names(_Service.GetFileTreeAll()(0).SubFolders))
    End Sub

    <Fact>
    Public Sub URLPathsAreRelativeToTheRoot_HiddenFilesAndThumbsLeftOut()
        ' A folder's URLPath is its parent's path below the root with a leading slash ("" for dom,
        ' "/dom" for type). A file's URLPath is its folder's path with a trailing slash ("dom/").
        Dim dom As ServerFolder = _Service.GetFileTreeDomain("dom")(0)
        Assert.Equal("", dom.URLPath)
        Assert.Equal("/dom", dom.SubFolders(0).URLPath)
        Assert.Equal("/dom/type", dom.SubFolders(0).SubFolders(0).URLPath)
        Assert.Equal("a.txt", dom.Files.Single().FileName)
        Assert.Equal("dom/", dom.Files(0).URLPath)
        Assert.Equal(Path.Combine(_Root, "dom"), dom.Files(0).FullPath)
        Assert.Equal("dom/type/sub/", dom.SubFolders(0).SubFolders(0).Files(0).URLPath)
        Assert.Equal("", _Service.GetFileTreeAll()(0).Files(0).URLPath)
    End Sub

    <Fact>
    Public Sub AFailingOperationThrowsAndRaisesNoEdEvent()
        Dim log As New List(Of String)
        AddHandler _Service.FolderDeleted, Sub(s, e) log.Add("deleted")
        ' The failed delete must leave the handler's log empty. The file case accepts any
        ' IOException subtype, since only a missing source is being tested.
        Assert.Throws(Of DirectoryNotFoundException)(Function() _Service.DeleteFolder(_Root, "missing"))
        Assert.Empty(log)
        Assert.ThrowsAny(Of IOException)(Function() _Service.UpdateFile(_Root, "missing.txt", _Root, "x.txt"))
    End Sub
End Class
