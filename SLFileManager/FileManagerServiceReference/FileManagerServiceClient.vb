Option Strict On
Option Explicit On

Imports System.ServiceModel

Namespace FileManagerServiceReference

    ''' <summary>
    ''' The page's side of the service contract, in the asynchronous Begin/End form. Action and
    ''' ReplyAction must match the service's, and parameter names are element names on the wire.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"), _
     ServiceContractAttribute(ConfigurationName:="FileManagerServiceReference.IFileManagerService")> _
    Public Interface IFileManagerService

        ''' <summary>
        ''' With AsyncPattern, WCF treats BeginAddFolder and EndAddFolder as one operation.
        ''' FolderPath and Foldername go in the request, callback and asyncState stay on the client,
        ''' and the End method's return value is the reply.
        ''' </summary>
        <OperationContractAttribute(AsyncPattern:=True, Action:="http://tempuri.org/IFileManagerService/AddFolder", ReplyAction:="http://tempuri.org/IFileManagerService/AddFolderResponse")> _
        Function BeginAddFolder(ByVal FolderPath As String, ByVal Foldername As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        ''' <summary>
        ''' Must be given the IAsyncResult that BeginAddFolder returned. An error sent back by the
        ''' service is thrown from here.
        ''' </summary>
        Function EndAddFolder(ByVal result As System.IAsyncResult) As String

        <OperationContractAttribute(AsyncPattern:=True, Action:="http://tempuri.org/IFileManagerService/DeleteFolder", ReplyAction:="http://tempuri.org/IFileManagerService/DeleteFolderResponse")> _
        Function BeginDeleteFolder(ByVal FolderPath As String, ByVal Foldername As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Function EndDeleteFolder(ByVal result As System.IAsyncResult) As String

        <OperationContractAttribute(AsyncPattern:=True, Action:="http://tempuri.org/IFileManagerService/UpdateFolder", ReplyAction:="http://tempuri.org/IFileManagerService/UpdateFolderResponse")> _
        Function BeginUpdateFolder(ByVal OrigFolderPath As String, ByVal OrigFolderName As String, ByVal NewFolderPath As String, ByVal NewFolderName As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Function EndUpdateFolder(ByVal result As System.IAsyncResult) As String

        <OperationContractAttribute(AsyncPattern:=True, Action:="http://tempuri.org/IFileManagerService/DeleteFile", ReplyAction:="http://tempuri.org/IFileManagerService/DeleteFileResponse")> _
        Function BeginDeleteFile(ByVal FilePath As String, ByVal FileName As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Function EndDeleteFile(ByVal result As System.IAsyncResult) As String

        <OperationContractAttribute(AsyncPattern:=True, Action:="http://tempuri.org/IFileManagerService/UpdateFile", ReplyAction:="http://tempuri.org/IFileManagerService/UpdateFileResponse")> _
        Function BeginUpdateFile(ByVal OrigFolderPath As String, ByVal OrigFileName As String, ByVal NewFolderPath As String, ByVal NewFileName As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Function EndUpdateFile(ByVal result As System.IAsyncResult) As String

        <OperationContractAttribute(AsyncPattern:=True, Action:="http://tempuri.org/IFileManagerService/GetFileTreeDomainAndTypeAndSubType", ReplyAction:="http://tempuri.org/IFileManagerService/GetFileTreeDomainAndTypeAndSubTypeResponse")> _
        Function BeginGetFileTreeDomainAndTypeAndSubType(ByVal domain As String, ByVal typePath As String, ByVal subTypePath As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        ''' <summary>
        ''' The service returns List(Of ServerFolder). Both collection types serialize the same way
        ''' on the wire, so the client reads the reply as an ObservableCollection.
        ''' </summary>
        Function EndGetFileTreeDomainAndTypeAndSubType(ByVal result As System.IAsyncResult) As System.Collections.ObjectModel.ObservableCollection(Of ServerFolder)

        <OperationContractAttribute(AsyncPattern:=True, Action:="http://tempuri.org/IFileManagerService/GetFileTreeDomainAndType", ReplyAction:="http://tempuri.org/IFileManagerService/GetFileTreeDomainAndTypeResponse")> _
        Function BeginGetFileTreeDomainAndType(ByVal domain As String, ByVal typePath As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Function EndGetFileTreeDomainAndType(ByVal result As System.IAsyncResult) As System.Collections.ObjectModel.ObservableCollection(Of ServerFolder)

        <OperationContractAttribute(AsyncPattern:=True, Action:="http://tempuri.org/IFileManagerService/GetFileTreeDomain", ReplyAction:="http://tempuri.org/IFileManagerService/GetFileTreeDomainResponse")> _
        Function BeginGetFileTreeDomain(ByVal domain As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Function EndGetFileTreeDomain(ByVal result As System.IAsyncResult) As System.Collections.ObjectModel.ObservableCollection(Of ServerFolder)

        <OperationContractAttribute(AsyncPattern:=True, Action:="http://tempuri.org/IFileManagerService/GetFileTreeAll", ReplyAction:="http://tempuri.org/IFileManagerService/GetFileTreeAllResponse")> _
        Function BeginGetFileTreeAll(ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Function EndGetFileTreeAll(ByVal result As System.IAsyncResult) As System.Collections.ObjectModel.ObservableCollection(Of ServerFolder)

        <OperationContractAttribute(AsyncPattern:=True, Action:="http://tempuri.org/IFileManagerService/Reset", ReplyAction:="http://tempuri.org/IFileManagerService/ResetResponse")> _
        Function BeginReset(ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        ''' <summary>
        ''' The service always answers True.
        ''' </summary>
        Function EndReset(ByVal result As System.IAsyncResult) As Boolean
    End Interface

    ''' <summary>
    ''' The page's client: each XAsync starts the call and raises XCompleted on the caller's
    ''' SynchronizationContext once the reply is in. The channel is opened before the first call
    ''' starts, so that a CloseAsync right after the call waits for it.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")> _
    Partial Public Class FileManagerServiceClient
        Inherits ClientBase(Of IFileManagerService)

        ''' <summary>
        ''' Each event fires once per matching XAsync call, whether the call succeeded or failed.
        ''' e.Error holds the error, and e.Results holds the End method's return as its only
        ''' element. UserState is always Nothing, because Invoke passes none.
        ''' </summary>
        Public Event AddFolderCompleted As System.EventHandler(Of AddFolderCompletedEventArgs)
        Public Event DeleteFolderCompleted As System.EventHandler(Of DeleteFolderCompletedEventArgs)
        Public Event UpdateFolderCompleted As System.EventHandler(Of UpdateFolderCompletedEventArgs)
        Public Event DeleteFileCompleted As System.EventHandler(Of DeleteFileCompletedEventArgs)
        Public Event UpdateFileCompleted As System.EventHandler(Of UpdateFileCompletedEventArgs)
        ''' <summary>
        ''' The tree events carry an ObservableCollection(Of ServerFolder) in e.Results(0).
        ''' </summary>
        Public Event GetFileTreeDomainAndTypeAndSubTypeCompleted As System.EventHandler(Of GetFileTreeDomainAndTypeAndSubTypeCompletedEventArgs)
        Public Event GetFileTreeDomainAndTypeCompleted As System.EventHandler(Of GetFileTreeDomainAndTypeCompletedEventArgs)
        Public Event GetFileTreeDomainCompleted As System.EventHandler(Of GetFileTreeDomainCompletedEventArgs)
        Public Event GetFileTreeAllCompleted As System.EventHandler(Of GetFileTreeAllCompletedEventArgs)
        Public Event ResetCompleted As System.EventHandler(Of ResetCompletedEventArgs)

        ''' <summary>
        ''' The binding and address are passed in directly rather than read from configuration.
        ''' </summary>
        Public Sub New(ByVal binding As System.ServiceModel.Channels.Binding, ByVal remoteAddress As EndpointAddress)
            MyBase.New(binding, remoteAddress)
        End Sub

        Private Sub Invoke(ByVal onBegin As BeginOperationDelegate, ByVal onEnd As EndOperationDelegate, ByVal onCompleted As System.Action(Of InvokeAsyncCompletedEventArgs))
            ' Only a client still in the Created state is opened here. One that is already open
            ' goes straight on, and one that is closed or faulted is not reopened.
            If Me.State = CommunicationState.Created Then
                Me.Open()
            End If
            ' InvokeAsync gets Nothing for inValues, because each lambda captures its own
            ' arguments, and Nothing for userState. Its completion callback receives the
            ' InvokeAsyncCompletedEventArgs as an Object, hence the cast before onCompleted. Only
            ' the Begin step is wrapped in BeginWithoutContext; the End step runs as given.
            MyBase.InvokeAsync(AddressOf New BeginWithoutContext(onBegin).Invoke, Nothing, onEnd, Sub(state) onCompleted(CType(state, InvokeAsyncCompletedEventArgs)), Nothing)
        End Sub

        ''' <summary>
        ''' Begins a call with no SynchronizationContext, so that the channel takes the request at
        ''' once rather than on another thread; a close that follows then waits for it. The reply
        ''' still comes on the caller's context.
        ''' </summary>
        Private Class BeginWithoutContext
            ''' <summary>
            ''' The Begin step of one call, which Invoke runs with the thread's context cleared.
            ''' </summary>
            Private ReadOnly _OnBegin As BeginOperationDelegate
            Public Sub New(ByVal onBegin As BeginOperationDelegate)
                _OnBegin = onBegin
            End Sub
            Public Function Invoke(ByVal inValues() As Object, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
                ' Kept so it can be put back. It may already be Nothing, in which case restoring
                ' it changes nothing.
                Dim context As System.Threading.SynchronizationContext = System.Threading.SynchronizationContext.Current
                ' Cleared only for the length of the Begin call, and only on the calling thread.
                System.Threading.SynchronizationContext.SetSynchronizationContext(Nothing)
                Try
                    ' inValues is passed through unchanged; the Begin lambdas ignore it.
                    Return _OnBegin(inValues, callback, asyncState)
                Finally
                    ' Finally puts the context back even when the Begin call throws. The exception
                    ' then reaches InvokeAsync, while the caller's thread keeps its own context
                    ' for later calls and for the reply.
                    System.Threading.SynchronizationContext.SetSynchronizationContext(context)
                End Try
            End Function
        End Class

        ''' <summary>
        ''' The Begin lambda ignores inValues and sends the captured arguments. The End lambda wraps
        ''' the single reply in a one-element array, so a reply of "Folder img added" becomes
        ''' e.Results(0) of AddFolderCompletedEventArgs. Every XAsync below follows the same three
        ''' steps.
        ''' </summary>
        Public Sub AddFolderAsync(ByVal FolderPath As String, ByVal Foldername As String)
            Me.Invoke(Function(inValues, callback, asyncState) Me.Channel.BeginAddFolder(FolderPath, Foldername, callback, asyncState), _
                      Function(result) New Object() {Me.Channel.EndAddFolder(result)}, _
                      Sub(e) RaiseEvent AddFolderCompleted(Me, New AddFolderCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState)))
        End Sub

        Public Sub DeleteFolderAsync(ByVal FolderPath As String, ByVal Foldername As String)
            Me.Invoke(Function(inValues, callback, asyncState) Me.Channel.BeginDeleteFolder(FolderPath, Foldername, callback, asyncState), _
                      Function(result) New Object() {Me.Channel.EndDeleteFolder(result)}, _
                      Sub(e) RaiseEvent DeleteFolderCompleted(Me, New DeleteFolderCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState)))
        End Sub

        ''' <summary>
        ''' The arguments go to BeginUpdateFolder in the order the service takes them: the original
        ''' path and name, then the new path and name.
        ''' </summary>
        Public Sub UpdateFolderAsync(ByVal OrigFolderPath As String, ByVal OrigFolderName As String, ByVal NewFolderPath As String, ByVal NewFolderName As String)
            Me.Invoke(Function(inValues, callback, asyncState) Me.Channel.BeginUpdateFolder(OrigFolderPath, OrigFolderName, NewFolderPath, NewFolderName, callback, asyncState), _
                      Function(result) New Object() {Me.Channel.EndUpdateFolder(result)}, _
                      Sub(e) RaiseEvent UpdateFolderCompleted(Me, New UpdateFolderCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState)))
        End Sub

        Public Sub DeleteFileAsync(ByVal FilePath As String, ByVal FileName As String)
            Me.Invoke(Function(inValues, callback, asyncState) Me.Channel.BeginDeleteFile(FilePath, FileName, callback, asyncState), _
                      Function(result) New Object() {Me.Channel.EndDeleteFile(result)}, _
                      Sub(e) RaiseEvent DeleteFileCompleted(Me, New DeleteFileCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState)))
        End Sub

        ''' <summary>
        ''' Moving and renaming are one call: a NewFolderPath that differs from OrigFolderPath moves
        ''' the file, and a different NewFileName renames it.
        ''' </summary>
        Public Sub UpdateFileAsync(ByVal OrigFolderPath As String, ByVal OrigFileName As String, ByVal NewFolderPath As String, ByVal NewFileName As String)
            Me.Invoke(Function(inValues, callback, asyncState) Me.Channel.BeginUpdateFile(OrigFolderPath, OrigFileName, NewFolderPath, NewFileName, callback, asyncState), _
                      Function(result) New Object() {Me.Channel.EndUpdateFile(result)}, _
                      Sub(e) RaiseEvent UpdateFileCompleted(Me, New UpdateFileCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState)))
        End Sub

        ''' <summary>
        ''' The three strings nest in this order under the server's root folder.
        ''' </summary>
        Public Sub GetFileTreeDomainAndTypeAndSubTypeAsync(ByVal domain As String, ByVal typePath As String, ByVal subTypePath As String)
            Me.Invoke(Function(inValues, callback, asyncState) Me.Channel.BeginGetFileTreeDomainAndTypeAndSubType(domain, typePath, subTypePath, callback, asyncState), _
                      Function(result) New Object() {Me.Channel.EndGetFileTreeDomainAndTypeAndSubType(result)}, _
                      Sub(e) RaiseEvent GetFileTreeDomainAndTypeAndSubTypeCompleted(Me, New GetFileTreeDomainAndTypeAndSubTypeCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState)))
        End Sub

        Public Sub GetFileTreeDomainAndTypeAsync(ByVal domain As String, ByVal typePath As String)
            Me.Invoke(Function(inValues, callback, asyncState) Me.Channel.BeginGetFileTreeDomainAndType(domain, typePath, callback, asyncState), _
                      Function(result) New Object() {Me.Channel.EndGetFileTreeDomainAndType(result)}, _
                      Sub(e) RaiseEvent GetFileTreeDomainAndTypeCompleted(Me, New GetFileTreeDomainAndTypeCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState)))
        End Sub

        Public Sub GetFileTreeDomainAsync(ByVal domain As String)
            Me.Invoke(Function(inValues, callback, asyncState) Me.Channel.BeginGetFileTreeDomain(domain, callback, asyncState), _
                      Function(result) New Object() {Me.Channel.EndGetFileTreeDomain(result)}, _
                      Sub(e) RaiseEvent GetFileTreeDomainCompleted(Me, New GetFileTreeDomainCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState)))
        End Sub

        ''' <summary>
        ''' No arguments are sent, and the reply list holds only the root folder.
        ''' </summary>
        Public Sub GetFileTreeAllAsync()
            Me.Invoke(Function(inValues, callback, asyncState) Me.Channel.BeginGetFileTreeAll(callback, asyncState), _
                      Function(result) New Object() {Me.Channel.EndGetFileTreeAll(result)}, _
                      Sub(e) RaiseEvent GetFileTreeAllCompleted(Me, New GetFileTreeAllCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState)))
        End Sub

        ''' <summary>
        ''' e.Results(0) carries the Boolean reply.
        ''' </summary>
        Public Sub ResetAsync()
            Me.Invoke(Function(inValues, callback, asyncState) Me.Channel.BeginReset(callback, asyncState), _
                      Function(result) New Object() {Me.Channel.EndReset(result)}, _
                      Sub(e) RaiseEvent ResetCompleted(Me, New ResetCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState)))
        End Sub

        ''' <summary>
        ''' Closes the channel once the calls already started are done.
        ''' </summary>
        Public Shadows Sub CloseAsync()
            ' Unlike the operations, the Begin step here is not wrapped in BeginWithoutContext,
            ' and Invoke's Open check is skipped.
            MyBase.InvokeAsync(Function(inValues, callback, asyncState) CType(Me, ICommunicationObject).BeginClose(callback, asyncState), Nothing, _
                               Function(result)
                                   ' EndClose returns nothing, so the results array is Nothing.
                                   ' The completion callback does nothing, and no event is raised
                                   ' when the close finishes.
                                   CType(Me, ICommunicationObject).EndClose(result)
                                   Return Nothing
                               End Function, Sub(state) Return, Nothing)
        End Sub
    End Class
End Namespace
