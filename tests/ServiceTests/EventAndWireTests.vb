''' <summary>
''' Receives the service's events through BindEvents, as a site's own code would bind them.
''' </summary>
Public Class EventReceiver
    ''' <summary>
    ''' Holds one line per event, in the order in which the service raises them.
    ''' </summary>
    Public ReadOnly Log As New List(Of String)
    Public Sub OnFolderAddingEvent(ByVal sender As Object, ByVal args As FolderAddingEventArgs)
        ' exists tells whether the new folder is on disk at that moment: False while adding, True
        ' once added.
        Log.Add("FolderAdding " & args.OrigFolderPath & "|" & args.NewFolderName & " exists=" & Directory.Exists(Path.Combine(args.OrigFolderPath, args.NewFolderName)))
    End Sub
    ''' <summary>
    ''' Bound with "on" and "EVENT" like the other handlers, so the test expects the name match to
    ''' ignore case.
    ''' </summary>
    Public Sub ONFOLDERADDEDEVENT(ByVal sender As Object, ByVal args As FolderAddedEventArgs)
        Log.Add("FolderAdded " & args.NewFolderName & " exists=" & Directory.Exists(Path.Combine(args.OrigFolderPath, args.NewFolderName)))
    End Sub
    Public Sub OnFolderUpdatingEvent(ByVal sender As Object, ByVal args As FolderUpdatingEventArgs)
        Log.Add("FolderUpdating " & args.OrigFileName & ">" & args.NewFileName)
    End Sub
    Public Sub OnFolderUpdatedEvent(ByVal sender As Object, ByVal args As FolderUpdatedEventArgs)
        Log.Add("FolderUpdated " & args.OrigFileName & ">" & args.NewFileName)
    End Sub
    Public Sub OnFolderDeletingEvent(ByVal sender As Object, ByVal args As FolderDeletingEventArgs)
        Log.Add("FolderDeleting " & args.OrigFileName)
    End Sub
    Public Sub OnFolderDeletedEvent(ByVal sender As Object, ByVal args As FolderDeletedEventArgs)
        Log.Add("FolderDeleted " & args.OrigFileName)
    End Sub
    Public Sub OnFileUpdatingEvent(ByVal sender As Object, ByVal args As FileUpdatingEventArgs)
        Log.Add("FileUpdating " & args.OrigFileName & ">" & args.NewFileName)
    End Sub
    Public Sub OnFileUpdatedEvent(ByVal sender As Object, ByVal args As FileUpdatedEventArgs)
        Log.Add("FileUpdated " & args.OrigFileName & ">" & args.NewFileName)
    End Sub
    Public Sub OnFileDeletingEvent(ByVal sender As Object, ByVal args As FileDeletingEventArgs)
        ' exists is True before the delete and False after it, as the test expects.
        Log.Add("FileDeleting " & args.OrigFileName & " exists=" & File.Exists(Path.Combine(args.OrigFolderPath, args.OrigFileName)))
    End Sub
    Public Sub OnFileDeletedEvent(ByVal sender As Object, ByVal args As FileDeletedEventArgs)
        Log.Add("FileDeleted " & args.OrigFileName & " exists=" & File.Exists(Path.Combine(args.OrigFolderPath, args.OrigFileName)))
    End Sub
End Class

Public Class EventTests
    ''' <summary>
    ''' This is a field initializer, so each test instance gets a root of its own.
    ''' </summary>
    Private ReadOnly _Root As String = Serve()

    <Fact>
    Public Sub EachIngAndEdEventReachesABoundReceiverInOrder()
        Dim service As New FileManagerService()
        ' The class name is matched whatever its case, but only with its namespace, as the other
        ' test shows.
        Dim receiver As EventReceiver = CType(BindEvents.CreateInstanceFromClassName("ServiceTests.eventreceiver"), EventReceiver)
        ' True binds each handler named "on" + event name + "EVENT", ignoring case; e.g.
        ' FolderAdding reaches OnFolderAddingEvent.
        BindEvents.BindEventsByName(service, receiver, True, "on", "EVENT")
        service.AddFolder(_Root, "n")
        service.UpdateFolder(_Root, "n", _Root, "m")
        service.DeleteFolder(_Root, "m")
        service.UpdateFile(_Root, "top.txt", _Root, "t.txt")
        service.DeleteFile(_Root, "t.txt")
        ' Each -ing event comes before its -ed event, and each operation's pair comes before the
        ' next operation's.
        Assert.Equal({"FolderAdding " & _Root & "|n exists=False", "FolderAdded n exists=True",
                      "FolderUpdating n>m", "FolderUpdated n>m", "FolderDeleting m", "FolderDeleted m",
                      "FileUpdating top.txt>t.txt", "FileUpdated top.txt>t.txt",
                      "FileDeleting t.txt exists=True", "FileDeleted t.txt exists=False"}, receiver.Log)
        ' False unbinds the same handlers, named here in other case, so the later AddFolder adds
        ' nothing to the 10 lines.
        BindEvents.BindEventsByName(service, receiver, False, "On", "Event")
        service.AddFolder(_Root, "again")
        Assert.Equal(10, receiver.Log.Count)
    End Sub

    <Fact>
    Public Sub BindEventsBindsOnlyPrefixNameSuffix_CreateInstanceGivesNothingForAnUnknownClass()
        Dim service As New FileManagerService()
        Dim receiver As New EventReceiver()
        ' With an empty suffix the names sought are like OnFolderAdding, which EventReceiver
        ' lacks, so nothing is bound.
        BindEvents.BindEventsByName(service, receiver, True, "On", "")
        service.AddFolder(_Root, "n")
        Assert.Empty(receiver.Log)
        Assert.Null(BindEvents.CreateInstanceFromClassName("ServiceTests.NoSuchReceiver"))
        Assert.Null(BindEvents.CreateInstanceFromClassName("EventReceiver"))
        ' With arguments, the instance comes from a constructor that takes them, here a path and a
        ' name.
        Assert.IsType(Of FolderAddingEventArgs)(BindEvents.CreateInstanceFromClassName("FileManagerWCFService.FolderAddingEventArgs", {"p", "n"}))
    End Sub
End Class

''' <summary>
''' Over WCF: WebServer started on its own site, called through the client library's FileManagerServiceClient.
''' </summary>
Public Class WireTests
    Implements IClassFixture(Of WebServerFixture)
    ''' <summary>
    ''' IClassFixture gives both tests one server, so the folder "wired" that one test makes stays
    ''' for the other.
    ''' </summary>
    Private ReadOnly _Server As WebServerFixture

    Public Sub New(ByVal server As WebServerFixture)
        _Server = server
    End Sub

    <Fact>
    Public Sub ClientLibraryCallsTheRunningService()
        Dim client = ServiceClient(_Server)
        Dim root As ServerFolder = client.GetFileTreeAll().Single()
        ' GetFileTreeAll gives a single root whose subfolders are the site's top folders.
        Assert.Equal({"dom", "other"}, root.SubFolders.Select(Function(f) f.FolderName).OrderBy(Function(n) n))
        Dim dom As ServerFolder = client.GetFileTreeDomain("dom").Single()
        ' A file's URLPath is its folder relative to the site root, with a trailing slash.
        Assert.Equal("dom/", dom.Files.Single().URLPath)
        Dim typed As ServerFolder = client.GetFileTreeDomainAndType("dom", "type").Single()
        Assert.Equal({"type", "b.jpg", "sub"}, {typed.FolderName, typed.Files.Single().FileName, typed.SubFolders.Single().FolderName})
        ' AddFolder takes a full disk path and returns the status text.
        Assert.Equal("Folder wired added", client.AddFolder(_Server.Root & "\other", "wired"))
        Assert.True(Directory.Exists(Path.Combine(_Server.Root, "other", "wired")))
        client.Close()
    End Sub

    <Fact>
    Public Sub AFailingOperationReachesTheClientAsAFault()
        Dim client = ServiceClient(_Server)
        ' The server's exception comes back to the client as a FaultException.
        Assert.Throws(Of ServiceModel.FaultException)(Function() client.DeleteFolder(_Server.Root, "missing"))
        client.Abort()
    End Sub
End Class
