' Declares the WCF service contract for browsing and changing server folders and files. Each
' member marked OperationContract is exposed to clients and returns ServerFolder or ServerFile
' lists, a String or a Boolean. Adding, deleting and updating operations are paired with before
' and after events whose handler types come from the FileManager namespace. Those events are not
' WCF operations, so clients calling the service cannot subscribe to them.
Imports FileManager
Imports System.ServiceModel

<ServiceContract()>
Public Interface IFileManagerService

#Region " Operations "

    <OperationContract()>
    Function GetFolders(ByVal FolderPath As String, ByVal FolderName As String) As List(Of ServerFolder)

    Event FolderAdding As FolderAddingEventHandler
    Event FolderAdded As FolderAddedEventHandler
    <OperationContract()>
    Function AddFolder(ByVal FolderPath As String, ByVal Foldername As String) As String

    Event FolderDeleting As FolderDeletingEventHandler
    Event FolderDeleted As FolderDeletedEventHandler
    <OperationContract()>
    Function DeleteFolder(ByVal FolderPath As String, ByVal Foldername As String) As String

    Event FolderUpdating As FolderUpdatingEventHandler
    Event FolderUpdated As FolderUpdatedEventHandler
    ''' <summary>
    ''' Original and new values are passed as separate path and name pairs, so one call can change
    ''' the folder's location, its name or both.
    ''' </summary>
    <OperationContract()>
    Function UpdateFolder(ByVal OrigFolderPath As String, ByVal OrigFolderName As String, ByVal NewFolderPath As String, ByVal NewFolderName As String) As String

    <OperationContract()>
    Function GetFiles(ByVal FilePath As String, ByVal FileName As String) As List(Of ServerFile)

    Event FileDeleting As FileDeletingEventHandler
    Event FileDeleted As FileDeletedEventHandler
    <OperationContract()>
    Function DeleteFile(ByVal FilePath As String, ByVal FileName As String) As String

    Event FileUpdating As FileUpdatingEventHandler
    Event FileUpdated As FileUpdatedEventHandler
    ''' <summary>
    ''' Takes folder paths for both the original and the new location, unlike DeleteFile, which
    ''' takes a FilePath.
    ''' </summary>
    <OperationContract()>
    Function UpdateFile(ByVal OrigFolderPath As String, ByVal OrigFileName As String, ByVal NewFolderPath As String, ByVal NewFileName As String) As String

#End Region

#Region " Other Functions "
    <OperationContract()>
    Function GetAllFileNames(ByVal baseDir As String) As String()

    ''' <summary>
    ''' The GetFileTree methods narrow step by step: by domain, then by type path, then by sub-type
    ''' path, while GetFileTreeAll takes no filter.
    ''' </summary>
    <OperationContract()>
    Function GetFileTreeDomainAndTypeAndSubType(ByVal domain As String, ByVal typePath As String, ByVal subTypePath As String) As List(Of ServerFolder)

    <OperationContract()>
    Function GetFileTreeDomainAndType(ByVal domain As String, ByVal typePath As String) As List(Of ServerFolder)

    <OperationContract()>
    Function GetFileTreeDomain(ByVal domain As String) As List(Of ServerFolder)

    <OperationContract()>
    Function GetFileTreeAll() As List(Of ServerFolder)

    <OperationContract()>
    Function Reset() As Boolean
#End Region

End Interface
