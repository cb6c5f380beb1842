''' <summary>
''' A site folder made for one test: top.txt, dom\a.txt (with a hidden file and thumbs.db beside
''' it), dom\type\b.jpg, dom\type\sub\c.pdf and the empty folder other.
''' </summary>
Public Class Site
    Public Shared Function Make() As String
        Dim root As String = IO.Path.Combine(IO.Path.GetTempPath(), "site" & Guid.NewGuid().ToString("N"))
        IO.Directory.CreateDirectory(IO.Path.Combine(root, "dom", "type", "sub"))
        IO.Directory.CreateDirectory(IO.Path.Combine(root, "other"))
        For Each f As String In {"top.txt", "dom/a.txt", "dom/.hidden", "dom/Thumbs.db", "dom/type/b.jpg", "dom/type/sub/c.pdf"}
            IO.File.WriteAllText(IO.Path.Combine(root, f), f)
        Next
        Return root
    End Function

    ''' <summary>
    ''' A program built beside this test project, as the README builds it: stubs/NAME/bin/CONFIG/TFM/FILE.
    ''' </summary>
    Public Shared Function Built(ByVal name As String, ByVal framework As String, ByVal file As String) As String
        Dim output As New IO.DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory.TrimEnd(IO.Path.DirectorySeparatorChar))
        Return IO.Path.Combine(output.Parent.Parent.Parent.Parent.Parent.FullName, "stubs", name, "bin", output.Parent.Name, framework, file)
    End Function
End Class

''' <summary>
''' WebServer run with mono on a site of its own and a free loopback port, as the README starts it.
''' </summary>
Public Class WebServerFixture
    Implements IDisposable

    Public ReadOnly Root As String = Site.Make()
    Public ReadOnly Address As String
    Private ReadOnly _Server As Process

    Public Sub New()
        Dim listener As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        listener.Start()
        Dim port As Integer = CType(listener.LocalEndpoint, Net.IPEndPoint).Port
        listener.Stop()
        Dim start As New ProcessStartInfo("mono", """" & Site.Built("WebServer", "net48", "WebServer.exe") & """ """ & Root & """ " & port) With {
            .UseShellExecute = False, .RedirectStandardInput = True, .RedirectStandardOutput = True}
        start.EnvironmentVariables("MONO_IOMAP") = "all"
        _Server = Process.Start(start)
        _Server.StandardOutput.ReadLine()
        Address = "http://127.0.0.1:" & port & "/"
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        _Server.StandardInput.Close()
        _Server.WaitForExit(10000)
    End Sub
End Class
