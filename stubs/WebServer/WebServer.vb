''' <summary>
''' Stand-in for IIS and the web site that hosts the service: "WebServer ROOT PORT" takes ROOT as
''' the site's root folder (FileTree.PathName) and serves FileManagerService at
''' http://127.0.0.1:PORT/FileManagerService.svc with BasicHttpBinding, until standard input closes.
''' It also takes the upload control's posts at FileUpload.ashx?path=FOLDER-URL&amp;name=FILE, the
''' file's bytes as the body, and writes the file into ROOT + FOLDER-URL.
''' </summary>
Module WebServer

    Sub Main(ByVal args() As String)
        FileTree.PathName = IO.Path.GetFullPath(args(0)).TrimEnd(IO.Path.DirectorySeparatorChar)
        Dim site As New Uri("http://127.0.0.1:" & args(1) & "/")
        Dim host As New ServiceHost(GetType(FileManagerService), site)
        host.AddServiceEndpoint(GetType(IFileManagerService), New BasicHttpBinding(), "FileManagerService.svc")
        host.Description.Behaviors.Add(New PlainFaults())
        host.Open()
        Dim uploads As New Net.HttpListener()
        uploads.Prefixes.Add("http://*:" & args(1) & "/FileUpload.ashx/")
        uploads.Start()
        uploads.BeginGetContext(AddressOf Upload, uploads)
        Console.WriteLine("serving " & FileTree.PathName & " at " & site.ToString() & "FileManagerService.svc")
        Console.In.ReadToEnd()
        uploads.Close()
        host.Close()
    End Sub

    Private Sub Upload(ByVal result As IAsyncResult)
        Dim uploads As Net.HttpListener = CType(result.AsyncState, Net.HttpListener)
        Dim context As Net.HttpListenerContext = uploads.EndGetContext(result)
        uploads.BeginGetContext(AddressOf Upload, uploads)
        Try
            Dim folder As String = FileTree.PathName & context.Request.QueryString("path")
            Using file As IO.FileStream = IO.File.Create(IO.Path.Combine(folder, IO.Path.GetFileName(context.Request.QueryString("name"))))
                context.Request.InputStream.CopyTo(file)
            End Using
        Catch ex As Exception
            Console.WriteLine("upload failed: " & ex.Message)
            context.Response.StatusCode = 500
        End Try
        context.Response.Close()
    End Sub

End Module

''' <summary>
''' Sends a failed operation's fault as IIS does. Mono's own fault carries an Action header that a
''' BasicHttpBinding client refuses to read.
''' </summary>
Friend Class PlainFaults
    Implements Description.IServiceBehavior, Dispatcher.IErrorHandler

    Public Sub ProvideFault(ByVal [error] As Exception, ByVal version As Channels.MessageVersion, ByRef fault As Channels.Message) Implements Dispatcher.IErrorHandler.ProvideFault
        fault = Channels.Message.CreateMessage(version, Channels.MessageFault.CreateFault(FaultCode.CreateReceiverFaultCode("InternalServiceFault", ""), "The server was unable to process the request due to an internal error."), Nothing)
    End Sub

    Public Function HandleError(ByVal [error] As Exception) As Boolean Implements Dispatcher.IErrorHandler.HandleError
        Return True
    End Function

    Public Sub ApplyDispatchBehavior(ByVal description As Description.ServiceDescription, ByVal host As ServiceHostBase) Implements Description.IServiceBehavior.ApplyDispatchBehavior
        For Each dispatcher As Dispatcher.ChannelDispatcher In host.ChannelDispatchers
            dispatcher.ErrorHandlers.Add(Me)
        Next
    End Sub

    Public Sub AddBindingParameters(ByVal description As Description.ServiceDescription, ByVal host As ServiceHostBase, ByVal endpoints As ObjectModel.Collection(Of Description.ServiceEndpoint), ByVal parameters As Channels.BindingParameterCollection) Implements Description.IServiceBehavior.AddBindingParameters
    End Sub

    Public Sub Validate(ByVal description As Description.ServiceDescription, ByVal host As ServiceHostBase) Implements Description.IServiceBehavior.Validate
    End Sub
End Class
