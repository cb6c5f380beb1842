''' <summary>
''' Reflection helpers that wire an object's events to handler methods by naming convention and
''' create objects from a class name. BindEventsByName adds or removes handlers on every public
''' event of the sender. GetObject searches the current AppDomain's loaded assemblies for a type,
''' and both CreateInstanceFromClassName overloads build on it, returning Nothing when no type
''' matches.
''' </summary>
Public Class BindEvents

#Region " VB Interfaces "

    ''' <summary>
    ''' Bind events manual
    ''' </summary>
    Public Shared Sub BindEventsByName(ByVal sender As Object, ByVal receiver As Object, ByVal bind As Boolean, ByVal handlerPrefix As String, ByVal handlerSufix As String)

        Dim receiverType As Type
        receiverType = receiver.GetType

        For Each ev As Reflection.EventInfo In sender.GetType.GetEvents

            ' The handler name is prefix + event name + suffix, matched ignoring case, so prefix
            ' "On" and event "Click" find "onclick"; events with no such method are skipped.
            Dim handler As Reflection.MethodInfo = receiverType.GetMethod(handlerPrefix & ev.Name & handlerSufix, Reflection.BindingFlags.IgnoreCase Or Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Public)

            If Not handler Is Nothing Then
                ' Throws if the method's signature does not fit the event's handler type.
                Dim d As [Delegate] = [Delegate].CreateDelegate(ev.EventHandlerType, receiver, handler.Name)
                If bind Then
                    ev.AddEventHandler(sender, d)
                Else
                    ' A newly created delegate still removes the earlier one, because delegates
                    ' with the same target and method compare equal.
                    ev.RemoveEventHandler(sender, d)
                End If

            End If

        Next

    End Sub

    ''' <summary>
    ''' Find an object by class name
    ''' </summary>
    Public Shared Function GetObject(ByVal className As String) As Type

        Dim Type As Type
        Dim Domain As AppDomain = AppDomain.CurrentDomain
        Dim assemblies As System.Reflection.Assembly() = Domain.GetAssemblies
        Dim Asm As System.Reflection.Assembly

        'Busca el objeto en todos los assemblies
        className = className.Replace("-", "_")
        ' Hyphens were turned into underscores, so "my-form" looks up "my_form". The name must be
        ' namespace-qualified, and the first matching assembly wins.
        For Each Asm In assemblies
            Type = Asm.GetType(className, False, True)
            If Not Type Is Nothing Then
                Return Type
            End If
        Next

        Return Nothing
    End Function

    ''' <summary>
    ''' Create an instance of a class
    ''' </summary>
    Public Shared Function CreateInstanceFromClassName(ByVal ClassName As String) As Object

        Dim Type As Type = GetObject(ClassName)

        If Type Is Nothing Then
            Return Nothing
        Else
            ' Requires a public parameterless constructor.
            Return Activator.CreateInstance(Type)
        End If
    End Function

    ''' <summary>
    ''' Create an instance of a class
    ''' </summary>
    Public Shared Function CreateInstanceFromClassName(ByVal ClassName As String, ByVal thisObject() As Object) As Object

        Dim Type As Type = GetObject(ClassName)

        If Type Is Nothing Then
            Return Nothing
        Else
            ' The array supplies the constructor arguments that pick which constructor runs.
            Return Activator.CreateInstance(Type, thisObject)
        End If

    End Function

#End Region 'VB Interfaces

End Class
