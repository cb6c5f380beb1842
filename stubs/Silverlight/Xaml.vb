Imports System.Reflection

Namespace System.Windows
    ''' <summary>
    ''' Reads a XAML file embedded in an assembly onto its component: creates the elements, sets
    ''' attributes, registers names, wires events to the component's methods, fills resources by
    ''' x:Key, resolves {StaticResource} and {Binding}, sets attached properties and keeps templates.
    ''' </summary>
    Friend Class XamlLoader
        Private Shared ReadOnly X As XNamespace = "http://schemas.microsoft.com/winfx/2006/xaml"
        ''' <summary>
        ''' The content property is the first of these names that the type has, taken in this order,
        ''' whereas Silverlight reads it from the type's ContentPropertyAttribute.
        ''' </summary>
        Private Shared ReadOnly ContentProperties As String() = {"Children", "Content", "Child", "Setters", "Columns"}
        Private ReadOnly _Component As Object
        Private ReadOnly _Assembly As Assembly

        Private Sub New(ByVal component As Object, ByVal asm As Assembly)
            _Component = component
            _Assembly = asm
        End Sub

        ''' <summary>
        ''' locator is "/Assembly;component/File.xaml", the resource File.xaml of that assembly.
        ''' </summary>
        Public Shared Sub Load(ByVal component As Object, ByVal locator As Uri)
            Dim parts As String() = locator.OriginalString.TrimStart("/"c).Split({";component/"}, StringSplitOptions.None)
            Dim asm As Assembly = Assembly.Load(parts(0))
            Dim names As New Dictionary(Of String, Object)
            Using stream As IO.Stream = asm.GetManifestResourceStream(parts(1))
                Call New XamlLoader(component, asm).Apply(component, XElement.Load(stream), names)
            End Using
            If TypeOf component Is FrameworkElement Then CType(component, FrameworkElement).Names = names
        End Sub

        ''' <summary>
        ''' A template's content, made anew, with a name scope of its own.
        ''' </summary>
        Friend Function BuildTemplate(ByVal element As XElement) As FrameworkElement
            Dim names As New Dictionary(Of String, Object)
            Dim built As FrameworkElement = CType(Build(element, names), FrameworkElement)
            built.Names = names
            Return built
        End Function

        Private Function Build(ByVal element As XElement, ByVal names As Dictionary(Of String, Object)) As Object
            Dim built As Object = Activator.CreateInstance(ResolveType(element.Name))
            If TypeOf built Is DataTemplate Then
                CType(built, DataTemplate).Content = element.Elements().First()
                CType(built, DataTemplate).Loader = Me
                ApplyAttributes(built, element, names)
            Else
                Apply(built, element, names)
            End If
            Return built
        End Function

        Private Sub Apply(ByVal target As Object, ByVal element As XElement, ByVal names As Dictionary(Of String, Object))
            ApplyAttributes(target, element, names)
            For Each child As XElement In element.Elements()
                Dim dot As Integer = child.Name.LocalName.IndexOf("."c)
                If dot < 0 Then
                    AddContent(target, Build(child, names))
                    Continue For
                End If
                ' A property element: Owner.Property
                Dim name As String = child.Name.LocalName.Substring(dot + 1)
                Dim prop As PropertyInfo = target.GetType().GetProperty(name)
                For Each valueElement As XElement In child.Elements()
                    Dim value As Object = Build(valueElement, names)
                    If prop Is Nothing Then
                        SetAttached(target, child.Name.Namespace + child.Name.LocalName.Substring(0, dot), name, value)
                    ElseIf TypeOf prop.GetValue(target) Is ResourceDictionary Then
                        CType(prop.GetValue(target), ResourceDictionary)(valueElement.Attribute(X + "Key").Value) = value
                    Else
                        Assign(target, prop, value)
                    End If
                Next
            Next
        End Sub

        Private Sub ApplyAttributes(ByVal target As Object, ByVal element As XElement, ByVal names As Dictionary(Of String, Object))
            For Each attribute As XAttribute In element.Attributes()
                Dim name As String = attribute.Name.LocalName
                If attribute.IsNamespaceDeclaration Then Continue For
                If name = "Name" AndAlso (attribute.Name.Namespace = X OrElse attribute.Name.Namespace = XNamespace.None) Then
                    names(attribute.Value) = target
                    CType(target, FrameworkElement).Name = attribute.Value
                    Continue For
                End If
                Dim value As Object = Markup(attribute.Value)
                Dim dot As Integer = name.IndexOf("."c)
                If dot >= 0 Then
                    SetAttached(target, attribute.Name.Namespace + name.Substring(0, dot), name.Substring(dot + 1), value)
                    Continue For
                End If
                ' x:Key, x:Class and design-time attributes
                If attribute.Name.Namespace <> XNamespace.None Then Continue For
                Dim ev As EventInfo = target.GetType().GetEvent(name)
                If ev IsNot Nothing Then
                    Dim handler As MethodInfo = _Component.GetType().GetMethod(attribute.Value, BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic)
                    ev.AddEventHandler(target, [Delegate].CreateDelegate(ev.EventHandlerType, _Component, handler))
                    Continue For
                End If
                Dim prop As PropertyInfo = target.GetType().GetProperty(name)
                If TypeOf value Is Data.Binding AndAlso prop.PropertyType IsNot GetType(Data.Binding) Then
                    CType(target, FrameworkElement).AddBinding(name, CType(value, Data.Binding))
                Else
                    prop.SetValue(target, ConvertTo(value, prop.PropertyType))
                End If
            Next
        End Sub

        Private Sub SetAttached(ByVal target As Object, ByVal owner As XName, ByVal name As String, ByVal value As Object)
            Dim dp As DependencyProperty = CType(ResolveType(owner).GetField(name & "Property").GetValue(Nothing), DependencyProperty)
            If TypeOf value Is Data.Binding Then
                CType(target, FrameworkElement).AddBinding(dp, CType(value, Data.Binding))
            Else
                CType(target, DependencyObject).SetValue(dp, value)
            End If
        End Sub

        Private Shared Sub AddContent(ByVal target As Object, ByVal child As Object)
            For Each name As String In ContentProperties
                Dim prop As PropertyInfo = target.GetType().GetProperty(name)
                If prop Is Nothing Then Continue For
                Assign(target, prop, child)
                Return
            Next
        End Sub

        ''' <summary>
        ''' Adds value to the property's collection, or sets the property to it.
        ''' </summary>
        Private Shared Sub Assign(ByVal target As Object, ByVal prop As PropertyInfo, ByVal value As Object)
            If TypeOf prop.GetValue(target) Is IList Then
                CType(prop.GetValue(target), IList).Add(value)
            Else
                prop.SetValue(target, value)
            End If
        End Sub

        ''' <summary>
        ''' {StaticResource Key} and {Binding Path, Key=Value, ...}; other text stays as it is.
        ''' </summary>
        Private Shared Function Markup(ByVal text As String) As Object
            If Not text.StartsWith("{") Then Return text
            Dim inner As String = text.Substring(1, text.Length - 2).Trim()
            Dim kind As String = inner.Split(" "c)(0)
            Dim args As New List(Of String)
            Dim depth As Integer = 0
            Dim current As String = ""
            For Each c As Char In inner.Substring(kind.Length)
                If c = "{"c Then depth += 1
                If c = "}"c Then depth -= 1
                If c = ","c AndAlso depth = 0 Then
                    args.Add(current.Trim())
                    current = ""
                Else
                    current &= c
                End If
            Next
            If current.Trim() <> "" Then args.Add(current.Trim())
            ' {StaticResource} is looked up only in Application.Current.Resources here, whereas
            ' Silverlight first searches the resources of the element and its ancestors.
            If kind = "StaticResource" Then Return Application.Current.Resources(args(0))
            Dim binding As New Data.Binding()
            For Each arg As String In args
                Dim eq As Integer = arg.IndexOf("="c)
                If eq < 0 Then
                    binding.Path = arg
                Else
                    GetType(Data.Binding).GetProperty(arg.Substring(0, eq).Trim()).SetValue(binding, Markup(arg.Substring(eq + 1).Trim()))
                End If
            Next
            Return binding
        End Function

        Private Shared Function ConvertTo(ByVal value As Object, ByVal type As Type) As Object
            If value Is Nothing OrElse type.IsInstanceOfType(value) Then Return value
            If type.IsEnum Then Return [Enum].Parse(type, CStr(value), True)
            If type Is GetType(Uri) Then Return New Uri(CStr(value), UriKind.RelativeOrAbsolute)
            ' Attribute text can become only an enum, a Uri or what Convert.ChangeType makes;
            ' Silverlight's parser also turns text into types such as Thickness, Brush or Color,
            ' which here would throw.
            Return Convert.ChangeType(value, type, Globalization.CultureInfo.InvariantCulture)
        End Function

        ''' <summary>
        ''' clr-namespace:N[;assembly=A] is namespace N in the app's assembly or in this one; any other
        ''' namespace (presentation, sdk, toolkit) is this assembly's type of that name.
        ''' </summary>
        Private Function ResolveType(ByVal name As XName) As Type
            If name.NamespaceName.StartsWith("clr-namespace:") Then
                Dim full As String = name.NamespaceName.Substring(14).Split(";"c)(0) & "." & name.LocalName
                Return If(_Assembly.GetType(full), GetType(XamlLoader).Assembly.GetType(full))
            End If
            Return GetType(XamlLoader).Assembly.GetExportedTypes().First(Function(t) t.Name = name.LocalName)
        End Function
    End Class
End Namespace
