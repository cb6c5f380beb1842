' Wraps a remote file manager service so callers can list, create, delete and rename folders and
' files, and fetch folder trees. IFileManagerService is the service contract, and its attributes
' fix the names under which each operation travels on the wire. FileManagerServiceClient inherits
' ClientBase, and each of its methods hands its arguments unchanged to the Channel that ClientBase
' builds from a binding and address. Calls block until the service replies. The only state is that
' channel, which belongs to the ClientBase instance.
Option Strict On
Option Explicit On


''' <summary>
''' Each constructor picks how ClientBase finds the binding and address. DebuggerStepThrough makes
''' the debugger step over these thin forwarding members.
''' </summary>
<System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "3.0.0.0")>  _
Public Class FileManagerServiceClient
    Inherits System.ServiceModel.ClientBase(Of SLFileManager.Web.FileManagerServiceReference.IFileManagerService)
    Implements SLFileManager.Web.FileManagerServiceReference.IFileManagerService
    
    ''' <summary>
    ''' Reads the binding and address from the config endpoint whose contract is the
    ''' ConfigurationName declared on IFileManagerService. ClientBase throws if no endpoint matches,
    ''' or if more than one does.
    ''' </summary>
    Public Sub New()
        MyBase.New
    End Sub
    
    ''' <summary>
    ''' Selects the config endpoint element by its name attribute, so one config can hold several
    ''' endpoints for this contract.
    ''' </summary>
    Public Sub New(ByVal endpointConfigurationName As String)
        MyBase.New(endpointConfigurationName)
    End Sub
    
    ''' <summary>
    ''' Keeps the binding from the named config endpoint but replaces its address with this string,
    ''' for example to point the same settings at another server.
    ''' </summary>
    Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As String)
        MyBase.New(endpointConfigurationName, remoteAddress)
    End Sub
    
    Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
        MyBase.New(endpointConfigurationName, remoteAddress)
    End Sub
    
    ''' <summary>
    ''' Needs no configuration at all, because the caller supplies both the binding and the address
    ''' in code.
    ''' </summary>
    Public Sub New(ByVal binding As System.ServiceModel.Channels.Binding, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
        MyBase.New(binding, remoteAddress)
    End Sub
    
    ''' <summary>
    ''' Returns whatever array the service sends. Transport or service faults reach the caller as
    ''' exceptions, not as an empty result.
    ''' </summary>
    Public Function GetFolders(ByVal FolderPath As String, ByVal FolderName As String) As FileManager.ServerFolder() Implements SLFileManager.Web.FileManagerServiceReference.IFileManagerService.GetFolders
        Return MyBase.Channel.GetFolders(FolderPath, FolderName)
    End Function
    
    ''' <summary>
    ''' The meaning of the returned string is set entirely by the service, and this client does not
    ''' inspect it.
    ''' </summary>
    Public Function AddFolder(ByVal FolderPath As String, ByVal Foldername As String) As String Implements SLFileManager.Web.FileManagerServiceReference.IFileManagerService.AddFolder
        Return MyBase.Channel.AddFolder(FolderPath, Foldername)
    End Function
    
    Public Function DeleteFolder(ByVal FolderPath As String, ByVal Foldername As String) As String Implements SLFileManager.Web.FileManagerServiceReference.IFileManagerService.DeleteFolder
        Return MyBase.Channel.DeleteFolder(FolderPath, Foldername)
    End Function
    
    ''' <summary>
    ''' Sends both the original and the new path and name, so one call can rename a folder, move it,
    ''' or do both.
    ''' </summary>
    Public Function UpdateFolder(ByVal OrigFolderPath As String, ByVal OrigFolderName As String, ByVal NewFolderPath As String, ByVal NewFolderName As String) As String Implements SLFileManager.Web.FileManagerServiceReference.IFileManagerService.UpdateFolder
        Return MyBase.Channel.UpdateFolder(OrigFolderPath, OrigFolderName, NewFolderPath, NewFolderName)
    End Function
    
    Public Function GetFiles(ByVal FilePath As String, ByVal FileName As String) As FileManager.ServerFile() Implements SLFileManager.Web.FileManagerServiceReference.IFileManagerService.GetFiles
        Return MyBase.Channel.GetFiles(FilePath, FileName)
    End Function
    
    Public Function DeleteFile(ByVal FilePath As String, ByVal FileName As String) As String Implements SLFileManager.Web.FileManagerServiceReference.IFileManagerService.DeleteFile
        Return MyBase.Channel.DeleteFile(FilePath, FileName)
    End Function
    
    ''' <summary>
    ''' Also takes the folder path on both sides, so a file can move between folders as well as be
    ''' renamed.
    ''' </summary>
    Public Function UpdateFile(ByVal OrigFolderPath As String, ByVal OrigFileName As String, ByVal NewFolderPath As String, ByVal NewFileName As String) As String Implements SLFileManager.Web.FileManagerServiceReference.IFileManagerService.UpdateFile
        Return MyBase.Channel.UpdateFile(OrigFolderPath, OrigFileName, NewFolderPath, NewFileName)
    End Function
    
    ''' <summary>
    ''' Asks for the file names under a base directory as a flat string array rather than as
    ''' ServerFile objects.
    ''' </summary>
    Public Function GetAllFileNames(ByVal baseDir As String) As String() Implements SLFileManager.Web.FileManagerServiceReference.IFileManagerService.GetAllFileNames
        Return MyBase.Channel.GetAllFileNames(baseDir)
    End Function
    
    ''' <summary>
    ''' The contract spells the second parameter typePath, and that spelling is the one that shapes
    ''' the message. VB ignores case, so the spelling here does not matter.
    ''' </summary>
    Public Function GetFileTreeDomainAndType(ByVal domain As String, ByVal typepath As String) As FileManager.ServerFolder() Implements SLFileManager.Web.FileManagerServiceReference.IFileManagerService.GetFileTreeDomainAndType
        Return MyBase.Channel.GetFileTreeDomainAndType(domain, typepath)
    End Function
    
    Public Function GetFileTreeDomain(ByVal domain As String) As FileManager.ServerFolder() Implements SLFileManager.Web.FileManagerServiceReference.IFileManagerService.GetFileTreeDomain
        Return MyBase.Channel.GetFileTreeDomain(domain)
    End Function
    
    ''' <summary>
    ''' Takes no filter, so the service chooses how much of the tree comes back.
    ''' </summary>
    Public Function GetFileTreeAll() As FileManager.ServerFolder() Implements SLFileManager.Web.FileManagerServiceReference.IFileManagerService.GetFileTreeAll
        Return MyBase.Channel.GetFileTreeAll
    End Function
End Class

''' <summary>
''' The ConfigurationName must match the contract attribute on client endpoint elements in config,
''' or the config-based constructors cannot find an endpoint.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "3.0.0.0"),  _
 System.ServiceModel.ServiceContractAttribute(ConfigurationName:="FileManagerServiceReference.IFileManagerService")>  _
Public Interface IFileManagerService
    
    ''' <summary>
    ''' Each Action and ReplyAction pair must equal the names the service expects for the operation.
    ''' Otherwise the service cannot route the request, or the client rejects the reply.
    ''' </summary>
    <System.ServiceModel.OperationContractAttribute([Action]:="http://tempuri.org/IFileManagerService/GetFolders", ReplyAction:="http://tempuri.org/IFileManagerService/GetFoldersResponse")>  _
    Function GetFolders(ByVal FolderPath As String, ByVal FolderName As String) As FileManager.ServerFolder()
    
    ''' <summary>
    ''' Folder creation reports back through a string, not through a typed result.
    ''' </summary>
    <System.ServiceModel.OperationContractAttribute([Action]:="http://tempuri.org/IFileManagerService/AddFolder", ReplyAction:="http://tempuri.org/IFileManagerService/AddFolderResponse")>  _
    Function AddFolder(ByVal FolderPath As String, ByVal Foldername As String) As String
    
    ''' <summary>
    ''' Deletion, like creation, reports back through a string.
    ''' </summary>
    <System.ServiceModel.OperationContractAttribute([Action]:="http://tempuri.org/IFileManagerService/DeleteFolder", ReplyAction:="http://tempuri.org/IFileManagerService/DeleteFolderResponse")>  _
    Function DeleteFolder(ByVal FolderPath As String, ByVal Foldername As String) As String
    
    ''' <summary>
    ''' Four strings are required: the original path and name, then the new path and name.
    ''' </summary>
    <System.ServiceModel.OperationContractAttribute([Action]:="http://tempuri.org/IFileManagerService/UpdateFolder", ReplyAction:="http://tempuri.org/IFileManagerService/UpdateFolderResponse")>  _
    Function UpdateFolder(ByVal OrigFolderPath As String, ByVal OrigFolderName As String, ByVal NewFolderPath As String, ByVal NewFolderName As String) As String
    
    ''' <summary>
    ''' Returns ServerFile objects, whereas GetFolders returns ServerFolder objects for the same
    ''' kind of path-and-name pair.
    ''' </summary>
    <System.ServiceModel.OperationContractAttribute([Action]:="http://tempuri.org/IFileManagerService/GetFiles", ReplyAction:="http://tempuri.org/IFileManagerService/GetFilesResponse")>  _
    Function GetFiles(ByVal FilePath As String, ByVal FileName As String) As FileManager.ServerFile()
    
    <System.ServiceModel.OperationContractAttribute([Action]:="http://tempuri.org/IFileManagerService/DeleteFile", ReplyAction:="http://tempuri.org/IFileManagerService/DeleteFileResponse")>  _
    Function DeleteFile(ByVal FilePath As String, ByVal FileName As String) As String
    
    <System.ServiceModel.OperationContractAttribute([Action]:="http://tempuri.org/IFileManagerService/UpdateFile", ReplyAction:="http://tempuri.org/IFileManagerService/UpdateFileResponse")>  _
    Function UpdateFile(ByVal OrigFolderPath As String, ByVal OrigFileName As String, ByVal NewFolderPath As String, ByVal NewFileName As String) As String
    
    ''' <summary>
    ''' The only operation that returns plain strings rather than folder or file objects.
    ''' </summary>
    <System.ServiceModel.OperationContractAttribute([Action]:="http://tempuri.org/IFileManagerService/GetAllFileNames", ReplyAction:="http://tempuri.org/IFileManagerService/GetAllFileNamesResponse")>  _
    Function GetAllFileNames(ByVal baseDir As String) As String()
    
    ''' <summary>
    ''' Narrows the tree by both domain and type path. GetFileTreeDomain narrows by domain alone,
    ''' and GetFileTreeAll applies no filter.
    ''' </summary>
    <System.ServiceModel.OperationContractAttribute([Action]:="http://tempuri.org/IFileManagerService/GetFileTreeDomainAndType", ReplyAction:="http://tempuri.org/IFileManagerService/GetFileTreeDomainAndTypeResponse")>  _
    Function GetFileTreeDomainAndType(ByVal domain As String, ByVal typePath As String) As FileManager.ServerFolder()
    
    <System.ServiceModel.OperationContractAttribute([Action]:="http://tempuri.org/IFileManagerService/GetFileTreeDomain", ReplyAction:="http://tempuri.org/IFileManagerService/GetFileTreeDomainResponse")>  _
    Function GetFileTreeDomain(ByVal domain As String) As FileManager.ServerFolder()
    
    ''' <summary>
    ''' The request carries no parameters at all.
    ''' </summary>
    <System.ServiceModel.OperationContractAttribute([Action]:="http://tempuri.org/IFileManagerService/GetFileTreeAll", ReplyAction:="http://tempuri.org/IFileManagerService/GetFileTreeAllResponse")>  _
    Function GetFileTreeAll() As FileManager.ServerFolder()
End Interface
