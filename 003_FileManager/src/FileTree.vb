''' <summary>
''' Each folder change has an -ing and an -ed handler, and each one takes its own argument type.
''' </summary>
Public Delegate Sub FolderAddedEventHandler(ByVal sender As Object, ByVal args As FolderAddedEventArgs)
Public Delegate Sub FolderAddingEventHandler(ByVal sender As Object, ByVal args As FolderAddingEventArgs)
Public Delegate Sub FolderUpdatedEventHandler(ByVal sender As Object, ByVal args As FolderUpdatedEventArgs)
Public Delegate Sub FolderUpdatingEventHandler(ByVal sender As Object, ByVal args As FolderUpdatingEventArgs)
Public Delegate Sub FolderDeletedEventHandler(ByVal sender As Object, ByVal args As FolderDeletedEventArgs)
Public Delegate Sub FolderDeletingEventHandler(ByVal sender As Object, ByVal args As FolderDeletingEventArgs)

''' <summary>
''' File handlers cover only updates and deletes; there is no file-added handler, unlike folders.
''' </summary>
Public Delegate Sub FileUpdatedEventHandler(ByVal sender As Object, ByVal args As FileUpdatedEventArgs)
Public Delegate Sub FileUpdatingEventHandler(ByVal sender As Object, ByVal args As FileUpdatingEventArgs)
Public Delegate Sub FileDeletedEventHandler(ByVal sender As Object, ByVal args As FileDeletedEventArgs)
Public Delegate Sub FileDeletingEventHandler(ByVal sender As Object, ByVal args As FileDeletingEventArgs)
