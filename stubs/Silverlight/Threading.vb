Imports System.Threading

Namespace System.Windows.Threading
    ''' <summary>
    ''' The UI thread's queue: work runs one item at a time, a layout pass once something has changed
    ''' what is laid out (a new ItemsSource, new elements), and an exception out of either goes to
    ''' Application.UnhandledException. The thread that makes it gets it as its
    ''' SynchronizationContext, which counts the asynchronous calls in flight.
    ''' </summary>
    Public Class Dispatcher
        Private ReadOnly _Queue As New Queue(Of Action)
        Private ReadOnly _Wake As New AutoResetEvent(False)
        Private _InFlight As Integer
        Private _LayoutDirty As Boolean

        Public Sub New()
            SynchronizationContext.SetSynchronizationContext(New DispatcherSynchronizationContext(Me))
        End Sub

        Public Sub BeginInvoke(ByVal work As Action)
            SyncLock _Queue
                _Queue.Enqueue(work)
            End SyncLock
            _Wake.Set()
        End Sub

        Public Sub BeginInvoke(ByVal d As [Delegate], ByVal ParamArray args() As Object)
            BeginInvoke(Sub() d.DynamicInvoke(args))
        End Sub

        Friend Sub InvalidateLayout()
            _LayoutDirty = True
        End Sub

        Friend Sub OperationStarted()
            Interlocked.Increment(_InFlight)
        End Sub

        Friend Sub OperationCompleted()
            Interlocked.Decrement(_InFlight)
            _Wake.Set()
        End Sub

        ''' <summary>
        ''' Runs queued work and layout passes until nothing is queued and no call is in flight.
        ''' </summary>
        Public Sub RunUntilIdle()
            Do
                Dim work As Action = Nothing
                SyncLock _Queue
                    If _Queue.Count > 0 Then work = _Queue.Dequeue()
                End SyncLock
                If work IsNot Nothing Then
                    Run(work)
                ElseIf _LayoutDirty Then
                    _LayoutDirty = False
                    Run(AddressOf Layout)
                ElseIf _InFlight > 0 Then
                    _Wake.WaitOne(1000)
                Else
                    Return
                End If
            Loop
        End Sub

        Private Sub Run(ByVal work As Action)
            Try
                work()
            Catch ex As Exception
                If TypeOf ex Is Reflection.TargetInvocationException Then ex = ex.InnerException
                If Not Application.Current.ReportUnhandled(ex) Then Console.WriteLine("unhandled: " & ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Makes the item containers and rows of new ItemsSources, raises Loaded on elements new to
        ''' the page and LayoutUpdated on all; a change made by a handler brings another pass.
        ''' </summary>
        Private Sub Layout()
            Dim elements As New List(Of FrameworkElement)
            Collect(Application.Current.RootVisual, elements)
            For Each element In elements.Where(Function(e) Not e.IsLoaded)
                element.RaiseLoaded()
            Next
            For Each element In elements
                element.RaiseLayoutUpdated()
            Next
        End Sub

        Private Shared Sub Collect(ByVal element As FrameworkElement, ByVal elements As List(Of FrameworkElement))
            If element Is Nothing Then Return
            TryCast(element, Controls.ItemsControl)?.Layout()
            elements.Add(element)
            For Each child In element.LogicalChildren
                Collect(child, elements)
            Next
        End Sub
    End Class

    Public Class DispatcherSynchronizationContext
        Inherits SynchronizationContext
        Private ReadOnly _Dispatcher As Dispatcher

        Public Sub New(ByVal dispatcher As Dispatcher)
            _Dispatcher = dispatcher
        End Sub

        Public Overrides Sub Post(ByVal d As SendOrPostCallback, ByVal state As Object)
            _Dispatcher.BeginInvoke(Sub() d(state))
        End Sub

        Public Overrides Sub OperationStarted()
            _Dispatcher.OperationStarted()
        End Sub

        Public Overrides Sub OperationCompleted()
            _Dispatcher.OperationCompleted()
        End Sub

        Public Overrides Function CreateCopy() As SynchronizationContext
            Return Me
        End Function
    End Class
End Namespace
