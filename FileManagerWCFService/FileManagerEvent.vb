Imports Microsoft.VisualBasic
Imports System

''' <summary>
''' Each delegate takes a sender and its own args type, so a handler only compiles against the stage
''' it names.
''' </summary>
Public Delegate Sub FolderAddingEvent(sender As Object, args As FolderAddingEventArgs) 'Event to indicate a folder is being added
Public Delegate Sub FolderAddedEvent(sender As Object, args As FolderAddedEventArgs) 'Event to indicate a folder is added
Public Delegate Sub FolderUpdatingEvent(sender As Object, args As FolderUpdatingEventArgs) 'Event to indicate a folder's name is being updated
Public Delegate Sub FolderUpdatedEvent(sender As Object, args As FolderUpdatedEventArgs) 'Event to indicate a folder's name is updated
Public Delegate Sub FolderDeletingEvent(sender As Object, args As FolderDeletingEventArgs) 'Event to indicate a folder is being deleted
Public Delegate Sub FolderDeletedEvent(sender As Object, args As FolderDeletedEventArgs) 'Event to indicate a folder is deleted
''' <summary>
''' Handlers on one event run in subscription order and share the args instance, and an exception
''' from one stops the rest from running.
''' </summary>
Public Delegate Sub FileUpdatingEvent(sender As Object, args As FileUpdatingEventArgs) 'Event to indicate a file is being updated
Public Delegate Sub FileUpdatedEvent(sender As Object, args As FileUpdatedEventArgs) 'Event to indicate a file is updateed
Public Delegate Sub FileDeletingEvent(sender As Object, args As FileDeletingEventArgs) 'Event to indicate a file is being deleted
Public Delegate Sub FileDeletedEvent(sender As Object, args As FileDeletedEventArgs) 'Event to indicate a file is deleted
