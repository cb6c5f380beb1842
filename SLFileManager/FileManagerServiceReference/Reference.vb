' Defines the data a file-manager service exchanges with this client, and the result wrappers for
' its asynchronous calls. The data contract serializer fills ServerFolder and ServerFile from
' service replies. A folder holds its files and its child folders in observable collections, so a
' whole tree arrives as one nested object graph that bindings can watch. Each property setter
' raises PropertyChanged only when its stored value changes, through its class's
' RaisePropertyChanged helper. Each CompletedEventArgs class receives a finished call's result
' array and returns its first element as a typed Result, after rethrowing any error or
' cancellation the call recorded.
Option Strict On
Option Explicit On


Namespace FileManagerServiceReference
    
    ''' <summary>
    ''' Folder node of the tree. The data contract name and namespace must match the service's
    ''' contract exactly, or the serializer will not map reply elements onto this type. All ten
    ''' members are marked IsRequired, so a reply missing any one of them fails to deserialize
    ''' instead of leaving a default value.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "3.0.0.0"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.Runtime.Serialization.DataContractAttribute(Name:="ServerFolder", [Namespace]:="http://schemas.datacontract.org/2004/07/FileManager")> _
    Public Class ServerFolder
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        Private _CreationDateField As Date
        
        ''' <summary>
        ''' Files directly in this folder. It can hold Nothing, and the node style converter treats
        ''' Nothing the same as an empty list.
        ''' </summary>
        Private _FilesField As System.Collections.ObjectModel.ObservableCollection(Of ServerFile)
        
        Private _FolderIDField As Integer
        
        Private _FolderNameField As String
        
        Private _FullPathField As String
        
        Private _ModifiedDateField As Date
        
        Private _OrigFolderNameField As String
        
        ''' <summary>
        ''' A plain number kept apart from the _SubFolders nesting. Nothing in this class keeps it
        ''' consistent with the folder that actually contains this one.
        ''' </summary>
        Private _ParentFolderIDField As Integer
        
        ''' <summary>
        ''' Child folders of this same type, so the tree nests as deep as the reply carries.
        ''' </summary>
        Private _SubFoldersField As System.Collections.ObjectModel.ObservableCollection(Of ServerFolder)
        
        Private _URLPathField As String
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' Date values are compared with Equals, which looks only at the tick count. A value that
        ''' differs only in its Kind counts as unchanged and raises no event.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=true)>  _
        Public Property _CreationDate() As Date
            Get
                Return Me._CreationDateField
            End Get
            Set
                If Not(Me._CreationDateField.Equals(value)) Then
                    Me._CreationDateField = value
                    ' The name passed is the property name with its leading underscore, so
                    ' bindings and listeners must use that exact spelling.
                    Me.RaisePropertyChanged("_CreationDate")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=true)>  _
        Public Property _Files() As System.Collections.ObjectModel.ObservableCollection(Of ServerFile)
            Get
                Return Me._FilesField
            End Get
            Set
                ' Collections are compared by reference, so assigning the same instance again
                ' raises nothing. Adding or removing items raises the collection's own
                ' CollectionChanged, not this PropertyChanged.
                If Not(Object.ReferenceEquals(Me._FilesField, value)) Then
                    Me._FilesField = value
                    Me.RaisePropertyChanged("_Files")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=true)>  _
        Public Property _FolderID() As Integer
            Get
                Return Me._FolderIDField
            End Get
            Set
                ' Integers are compared by value: setting 5 over 5 raises nothing, while 5 over 0
                ' raises one event.
                If Not(Me._FolderIDField.Equals(value)) Then
                    Me._FolderIDField = value
                    Me.RaisePropertyChanged("_FolderID")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=true)>  _
        Public Property _FolderName() As String
            Get
                Return Me._FolderNameField
            End Get
            Set
                ' Strings are compared by reference, not by text. A distinct string instance with
                ' the same characters still counts as a change and raises the event, while Nothing
                ' over Nothing raises none.
                If Not(Object.ReferenceEquals(Me._FolderNameField, value)) Then
                    Me._FolderNameField = value
                    Me.RaisePropertyChanged("_FolderName")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=true)>  _
        Public Property _FullPath() As String
            Get
                Return Me._FullPathField
            End Get
            Set
                If Not(Object.ReferenceEquals(Me._FullPathField, value)) Then
                    Me._FullPathField = value
                    Me.RaisePropertyChanged("_FullPath")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=true)>  _
        Public Property _ModifiedDate() As Date
            Get
                Return Me._ModifiedDateField
            End Get
            Set
                If Not(Me._ModifiedDateField.Equals(value)) Then
                    Me._ModifiedDateField = value
                    Me.RaisePropertyChanged("_ModifiedDate")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=true)>  _
        Public Property _OrigFolderName() As String
            Get
                Return Me._OrigFolderNameField
            End Get
            Set
                ' Follows the same reference rule as _FolderName. Setting it does not touch
                ' _FolderName, and the two may differ freely.
                If Not(Object.ReferenceEquals(Me._OrigFolderNameField, value)) Then
                    Me._OrigFolderNameField = value
                    Me.RaisePropertyChanged("_OrigFolderName")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=true)>  _
        Public Property _ParentFolderID() As Integer
            Get
                Return Me._ParentFolderIDField
            End Get
            Set
                If Not(Me._ParentFolderIDField.Equals(value)) Then
                    Me._ParentFolderIDField = value
                    Me.RaisePropertyChanged("_ParentFolderID")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=true)>  _
        Public Property _SubFolders() As System.Collections.ObjectModel.ObservableCollection(Of ServerFolder)
            Get
                Return Me._SubFoldersField
            End Get
            Set
                ' Replacing the list raises the event once, and a binding sees the new list.
                ' Handlers attached to the old list stay on the old list.
                If Not(Object.ReferenceEquals(Me._SubFoldersField, value)) Then
                    Me._SubFoldersField = value
                    Me.RaisePropertyChanged("_SubFolders")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=true)>  _
        Public Property _URLPath() As String
            Get
                Return Me._URLPathField
            End Get
            Set
                If Not(Object.ReferenceEquals(Me._URLPathField, value)) Then
                    Me._URLPathField = value
                    Me.RaisePropertyChanged("_URLPath")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Shared by every setter of this class. It is Protected, so a subclass can raise the event
        ''' for its own members.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' PropertyChangedEvent is the hidden field VB creates for the PropertyChanged event.
            ' Copying it into a local first means the test and the call see the same delegate,
            ' even if another thread removes the last handler in between.
            Dim propertyChanged As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            ' With no listeners, no event args are created at all.
            If (Not (propertyChanged) Is Nothing) Then
                ' Runs every attached handler on the calling thread, with Me as sender, so a
                ' listener attached to several folders can tell which one changed.
                propertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    ''' <summary>
    ''' File leaf of the tree, in the same contract namespace as ServerFolder and with the same
    ''' change-notification pattern. All eight members are required in every reply.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "3.0.0.0"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.Runtime.Serialization.DataContractAttribute(Name:="ServerFile", [Namespace]:="http://schemas.datacontract.org/2004/07/FileManager")> _
    Public Class ServerFile
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        Private _CreationDateField As Date
        
        Private _FileIDField As Integer
        
        Private _FileNameField As String
        
        Private _FullPathField As String
        
        Private _ModifiedDateField As Date
        
        Private _OrigFileNameField As String
        
        ''' <summary>
        ''' Stored as a 64-bit number, so sizes beyond Integer's range of about 2.1 billion fit
        ''' without overflow.
        ''' </summary>
        Private _SizeField As Long
        
        ''' <summary>
        ''' The image converter joins _URLPath and _FileName by plain concatenation to build a
        ''' preview path. For that path to be correct, _URLPath must end with its own separator,
        ''' e.g. "Uploads/" &amp; "a.png" gives "Uploads/a.png".
        ''' </summary>
        Private _URLPathField As String
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=true)>  _
        Public Property _CreationDate() As Date
            Get
                Return Me._CreationDateField
            End Get
            Set
                If Not(Me._CreationDateField.Equals(value)) Then
                    Me._CreationDateField = value
                    Me.RaisePropertyChanged("_CreationDate")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=true)>  _
        Public Property _FileID() As Integer
            Get
                Return Me._FileIDField
            End Get
            Set
                ' Compared by value, like every Integer and Long member here.
                If Not(Me._FileIDField.Equals(value)) Then
                    Me._FileIDField = value
                    Me.RaisePropertyChanged("_FileID")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=true)>  _
        Public Property _FileName() As String
            Get
                Return Me._FileNameField
            End Get
            Set
                ' Compared by reference. Re-assigning an equal but separately built name still
                ' raises the event, which any listener must tolerate.
                If Not(Object.ReferenceEquals(Me._FileNameField, value)) Then
                    Me._FileNameField = value
                    Me.RaisePropertyChanged("_FileName")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=true)>  _
        Public Property _FullPath() As String
            Get
                Return Me._FullPathField
            End Get
            Set
                If Not(Object.ReferenceEquals(Me._FullPathField, value)) Then
                    Me._FullPathField = value
                    Me.RaisePropertyChanged("_FullPath")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=true)>  _
        Public Property _ModifiedDate() As Date
            Get
                Return Me._ModifiedDateField
            End Get
            Set
                If Not(Me._ModifiedDateField.Equals(value)) Then
                    Me._ModifiedDateField = value
                    Me.RaisePropertyChanged("_ModifiedDate")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=true)>  _
        Public Property _OrigFileName() As String
            Get
                Return Me._OrigFileNameField
            End Get
            Set
                ' Kept separately from _FileName, and nothing here relates the two values.
                If Not(Object.ReferenceEquals(Me._OrigFileNameField, value)) Then
                    Me._OrigFileNameField = value
                    Me.RaisePropertyChanged("_OrigFileName")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=true)>  _
        Public Property _Size() As Long
            Get
                Return Me._SizeField
            End Get
            Set
                ' The same number as a Long raises nothing. For example, 1024 over 1024 is silent,
                ' while 1024 over 0 raises "_Size".
                If Not(Me._SizeField.Equals(value)) Then
                    Me._SizeField = value
                    Me.RaisePropertyChanged("_Size")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=true)>  _
        Public Property _URLPath() As String
            Get
                Return Me._URLPathField
            End Get
            Set
                If Not(Object.ReferenceEquals(Me._URLPathField, value)) Then
                    Me._URLPathField = value
                    Me.RaisePropertyChanged("_URLPath")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Same helper as in ServerFolder. Each class has its own copy because each declares its
        ''' own event.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' The local copy guards against the last handler being removed between the Nothing
            ' check and the call.
            Dim propertyChanged As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (propertyChanged) Is Nothing) Then
                propertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    ''' <summary>
    ''' Wraps the outcome of the reset call. The result array must hold the Boolean return value at
    ''' index 0.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "3.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class ResetCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' The same array the constructor received. The cast makes no copy, so later changes to
        ''' that array show through Result.
        ''' </summary>
        Private results() As Object
        
        Public Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            ' The base class keeps the exception, the cancelled flag and the user state, and
            ' exposes them as Error, Cancelled and UserState.
            MyBase.New(exception, cancelled, userState)
            Me.results = CType(results,Object())
        End Sub
        
        Public ReadOnly Property Result() As Boolean
            Get
                ' Throws before the array is read: a TargetInvocationException wrapping Error if
                ' the call failed, or an InvalidOperationException if it was cancelled. On those
                ' paths the results array may even be Nothing without harm.
                Me.RaiseExceptionIfNecessary
                ' CType from Object to Boolean converts rather than only unboxing, so a Nothing at
                ' index 0 yields False. An empty array throws IndexOutOfRangeException here.
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Result is a list of ServerFolder objects, each of which can carry its own files and
    ''' subfolders.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "3.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class GetFoldersCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Public Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            ' Keeps the reference. Reading Result later goes back to this same array.
            Me.results = CType(results,Object())
        End Sub
        
        Public ReadOnly Property Result() As System.Collections.ObjectModel.ObservableCollection(Of ServerFolder)
            Get
                Me.RaiseExceptionIfNecessary
                ' For a collection type, CType is a plain reference cast: Nothing stays Nothing,
                ' and any other type at index 0 throws InvalidCastException.
                Return CType(Me.results(0),System.Collections.ObjectModel.ObservableCollection(Of ServerFolder))
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Result is a String, and its meaning is whatever the service puts at index 0.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "3.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class AddFolderCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Public Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = CType(results,Object())
        End Sub
        
        Public ReadOnly Property Result() As String
            Get
                ' Reading Result on a failed call throws here, so a handler should check Error or
                ' Cancelled first.
                Me.RaiseExceptionIfNecessary
                ' CType to String keeps Nothing as Nothing, so a handler can receive Nothing even
                ' after a successful call.
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Same String-result shape as AddFolderCompletedEventArgs. Reading Result rethrows a failed or
    ''' cancelled delete first.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "3.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class DeleteFolderCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Public Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = CType(results,Object())
        End Sub
        
        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Same String-result shape. The updated folder itself is not returned, so any ServerFolder
    ''' already on screen is not changed by this result.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "3.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class UpdateFolderCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Public Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = CType(results,Object())
        End Sub
        
        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Result lists ServerFile objects for a single request, with no folder nesting involved.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "3.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class GetFilesCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Public Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = CType(results,Object())
        End Sub
        
        Public ReadOnly Property Result() As System.Collections.ObjectModel.ObservableCollection(Of ServerFile)
            Get
                Me.RaiseExceptionIfNecessary
                ' A reply with no files can still be an empty collection rather than Nothing.
                ' Callers bound to it should handle both.
                Return CType(Me.results(0),System.Collections.ObjectModel.ObservableCollection(Of ServerFile))
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Same String-result shape as the folder calls. The deleted file is not removed from any bound
    ''' collection by this class.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "3.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class DeleteFileCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Public Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = CType(results,Object())
        End Sub
        
        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Same String-result shape. Reading Result after a cancelled update throws
    ''' InvalidOperationException.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "3.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class UpdateFileCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Public Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = CType(results,Object())
        End Sub
        
        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Result is a flat list of plain strings, not ServerFile objects, so no entry carries change
    ''' notification of its own.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "3.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class GetAllFileNamesCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Public Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = CType(results,Object())
        End Sub
        
        Public ReadOnly Property Result() As System.Collections.ObjectModel.ObservableCollection(Of String)
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),System.Collections.ObjectModel.ObservableCollection(Of String))
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' One of four tree calls with the same folder-list result type. Which folders it holds is
    ''' decided by the service, not by this class.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "3.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class GetFileTreeDomainAndTypeAndSubTypeCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Public Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = CType(results,Object())
        End Sub
        
        Public ReadOnly Property Result() As System.Collections.ObjectModel.ObservableCollection(Of ServerFolder)
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),System.Collections.ObjectModel.ObservableCollection(Of ServerFolder))
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Same folder-list result type as the other tree calls. Only the call it belongs to
    ''' distinguishes it.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "3.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class GetFileTreeDomainAndTypeCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Public Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = CType(results,Object())
        End Sub
        
        Public ReadOnly Property Result() As System.Collections.ObjectModel.ObservableCollection(Of ServerFolder)
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),System.Collections.ObjectModel.ObservableCollection(Of ServerFolder))
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Same folder-list result type. Each returned folder brings its nested _SubFolders and _Files
    ''' in the same graph.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "3.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class GetFileTreeDomainCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Public Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = CType(results,Object())
        End Sub
        
        Public ReadOnly Property Result() As System.Collections.ObjectModel.ObservableCollection(Of ServerFolder)
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),System.Collections.ObjectModel.ObservableCollection(Of ServerFolder))
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Same folder-list result type as the three other tree calls. The whole graph is built before
    ''' this object exists, so reading Result does no further work.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "3.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class GetFileTreeAllCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Public Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = CType(results,Object())
        End Sub
        
        Public ReadOnly Property Result() As System.Collections.ObjectModel.ObservableCollection(Of ServerFolder)
            Get
                Me.RaiseExceptionIfNecessary
                ' Index 0 must hold the tree list, or Nothing.
                Return CType(Me.results(0),System.Collections.ObjectModel.ObservableCollection(Of ServerFolder))
            End Get
        End Property
    End Class
    
End Namespace
