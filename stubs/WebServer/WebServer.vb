''' <summary>
''' Stand-in for IIS and the web site that hosts the service: "WebServer ROOT PORT" takes ROOT as
''' the site's root folder (FileTree.PathName) and serves FileManagerService at
''' http://127.0.0.1:PORT/FileManagerService.svc with BasicHttpBinding, until standard input closes.
''' </summary>
Module WebServer

    Sub Main(ByVal args() As String)
        FileTree.PathName = IO.Path.GetFullPath(args(0)).TrimEnd(IO.Path.DirectorySeparatorChar)
        Dim site As New Uri("http://127.0.0.1:" & args(1) & "/")
        Dim host As New ServiceHost(GetType(FileManagerService), site)
        host.AddServiceEndpoint(GetType(IFileManagerService), New BasicHttpBinding(), "FileManagerService.svc")
        host.Open()
        Console.WriteLine("serving " & FileTree.PathName & " at " & site.ToString() & "FileManagerService.svc")
        Console.In.ReadToEnd()
        host.Close()
    End Sub

End Module
