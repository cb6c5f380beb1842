' Stand-in for the Silverlight runtime that runs the page: the types and members that the page's code
' and its two XAML files use, and no rendering. Application.LoadComponent reads the XAML embedded in
' the app's assembly (Xaml.vb); one UI thread runs the dispatcher (Threading.vb); MessageBox asks on
' standard input and the HTML bridge prints what the page hands to the browser (Browser.vb).
Namespace System.Windows

    Public Enum Visibility
        Visible
        Collapsed
    End Enum

    Public Enum MessageBoxButton
        OK
        OKCancel
    End Enum

    Public Enum MessageBoxResult
        None = 0
        OK = 1
        Cancel = 2
    End Enum

    Public Delegate Sub PropertyChangedCallback(ByVal d As DependencyObject, ByVal e As DependencyPropertyChangedEventArgs)

    Public Class PropertyMetadata
        Friend ReadOnly Callback As PropertyChangedCallback
        Public Sub New(ByVal propertyChangedCallback As PropertyChangedCallback)
            Callback = propertyChangedCallback
        End Sub
    End Class

    Public Class DependencyProperty
        Friend Metadata As PropertyMetadata
        Public Shared Function RegisterAttached(ByVal name As String, ByVal propertyType As Type, ByVal ownerType As Type, ByVal defaultMetadata As PropertyMetadata) As DependencyProperty
            ' Name, type and owner are ignored and no default value is kept, so GetValue gives
            ' Nothing for a property never set, unlike Silverlight, which gives the registered or
            ' type default.
            Return New DependencyProperty With {.Metadata = defaultMetadata}
        End Function
    End Class

    Public Class DependencyPropertyChangedEventArgs
        Public ReadOnly Property OldValue As Object
        Public ReadOnly Property NewValue As Object
        Public Sub New(ByVal oldValue As Object, ByVal newValue As Object)
            Me.OldValue = oldValue
            Me.NewValue = newValue
        End Sub
    End Class

    Public Class DependencyObject
        Private ReadOnly _Values As New Dictionary(Of DependencyProperty, Object)

        Public Function GetValue(ByVal dp As DependencyProperty) As Object
            Dim value As Object = Nothing
            _Values.TryGetValue(dp, value)
            Return value
        End Function

        Public Sub SetValue(ByVal dp As DependencyProperty, ByVal value As Object)
            Dim old As Object = GetValue(dp)
            _Values(dp) = value
            ' The callback runs on every SetValue, even when the value does not change, unlike
            ' Silverlight, which calls it only on a change.
            If dp.Metadata IsNot Nothing Then dp.Metadata.Callback(Me, New DependencyPropertyChangedEventArgs(old, value))
        End Sub
    End Class

    Public Class RoutedEventArgs
        Inherits EventArgs
        Public Property OriginalSource As Object
    End Class

    Public Class ExceptionRoutedEventArgs
        Inherits RoutedEventArgs
    End Class

    Public Class RoutedPropertyChangedEventArgs(Of T)
        Inherits RoutedEventArgs
        Public ReadOnly Property OldValue As T
        Public ReadOnly Property NewValue As T
        Public Sub New(ByVal oldValue As T, ByVal newValue As T)
            Me.OldValue = oldValue
            Me.NewValue = newValue
        End Sub
    End Class

    ''' <summary>
    ''' An element of the page: its name scope, DataContext (inherited from its parent), bindings,
    ''' and the Loaded and LayoutUpdated events that the layout pass raises.
    ''' </summary>
    Public Class FrameworkElement
        Inherits DependencyObject
        Public Property Name As String
        Public Property Visibility As Visibility
        ''' <summary>
        ''' Style is stored but its setters are never applied, unlike Silverlight.
        ''' </summary>
        Public Property Style As Style
        Public Property Parent As FrameworkElement
        Public Event Loaded(ByVal sender As Object, ByVal e As RoutedEventArgs)
        Public Event LayoutUpdated As EventHandler
        Friend Names As Dictionary(Of String, Object)
        Friend IsLoaded As Boolean
        Private ReadOnly _Bindings As New List(Of KeyValuePair(Of Object, Data.Binding))
        Private _DataContext As Object
        Private _HasDataContext As Boolean

        Public Sub New()
            Deployment.Current.Dispatcher.InvalidateLayout()
        End Sub

        Public Property DataContext As Object
            Get
                If _HasDataContext OrElse Parent Is Nothing Then Return _DataContext
                Return Parent.DataContext
            End Get
            Set(ByVal value As Object)
                _DataContext = value
                _HasDataContext = True
                ' Bindings are refreshed only here and when grid rows are made; unlike
                ' Silverlight, a source raising PropertyChanged does not update the bound
                ' properties.
                UpdateBindings()
            End Set
        End Property

        Public Function FindName(ByVal name As String) As Object
            Dim found As Object = Nothing
            If Names IsNot Nothing AndAlso Names.TryGetValue(name, found) Then Return found
            Return If(Parent Is Nothing, Nothing, Parent.FindName(name))
        End Function

        Friend Overridable ReadOnly Property LogicalChildren As IEnumerable(Of FrameworkElement)
            Get
                Return New FrameworkElement() {}
            End Get
        End Property

        ''' <summary>
        ''' Binds a property (by name) or an attached property to the DataContext.
        ''' </summary>
        Friend Sub AddBinding(ByVal target As Object, ByVal binding As Data.Binding)
            _Bindings.Add(New KeyValuePair(Of Object, Data.Binding)(target, binding))
        End Sub

        ''' <summary>
        ''' Sets each bound property from the DataContext, here and in every element below.
        ''' </summary>
        Friend Sub UpdateBindings()
            Dim context As Object = DataContext
            If context IsNot Nothing Then
                For Each b In _Bindings
                    Dim value As Object = b.Value.Evaluate(context)
                    If TypeOf b.Key Is DependencyProperty Then
                        SetValue(CType(b.Key, DependencyProperty), value)
                    Else
                        Me.GetType().GetProperty(CStr(b.Key)).SetValue(Me, value)
                    End If
                Next
            End If
            For Each child In LogicalChildren
                child.UpdateBindings()
            Next
        End Sub

        Friend Sub RaiseLoaded()
            IsLoaded = True
            RaiseEvent Loaded(Me, New RoutedEventArgs With {.OriginalSource = Me})
        End Sub

        Friend Sub RaiseLayoutUpdated()
            RaiseEvent LayoutUpdated(Me, EventArgs.Empty)
        End Sub
    End Class

    Public Class Style
        Public Property TargetType As String
        Public ReadOnly Property Setters As New List(Of Setter)
    End Class

    Public Class Setter
        Public Property [Property] As String
        Public Property Value As Object
    End Class

    ''' <summary>
    ''' Resources by key; a missing key gives Nothing.
    ''' </summary>
    Public Class ResourceDictionary
        Inherits Dictionary(Of Object, Object)
        Default Public Shadows Property Item(ByVal key As Object) As Object
            Get
                Dim value As Object = Nothing
                TryGetValue(key, value)
                Return value
            End Get
            Set(ByVal value As Object)
                MyBase.Item(key) = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' A template kept as XAML, made anew for each item.
    ''' </summary>
    Public Class DataTemplate
        Friend Content As XElement
        Friend Loader As XamlLoader
        Public Function LoadContent() As DependencyObject
            Return Loader.BuildTemplate(Content)
        End Function
    End Class

    Public Class HierarchicalDataTemplate
        Inherits DataTemplate
        Public Property ItemsSource As Data.Binding
    End Class

    Public Class StartupEventArgs
        Inherits EventArgs
    End Class

    Public Class ApplicationUnhandledExceptionEventArgs
        Inherits EventArgs
        Public ReadOnly Property ExceptionObject As Exception
        Public Property Handled As Boolean
        Public Sub New(ByVal ex As Exception)
            ExceptionObject = ex
        End Sub
    End Class

    Public Class Application
        Public Shared Property Current As Application
        Public ReadOnly Property Resources As New ResourceDictionary()
        Public ReadOnly Property Host As New Interop.SilverlightHost()
        Public Property RootVisual As FrameworkElement
        Public Event Startup(ByVal sender As Object, ByVal e As StartupEventArgs)
        Public Event [Exit](ByVal sender As Object, ByVal e As EventArgs)
        Public Event UnhandledException(ByVal sender As Object, ByVal e As ApplicationUnhandledExceptionEventArgs)

        Public Sub New()
            Current = Me
        End Sub

        Public Shared Sub LoadComponent(ByVal component As Object, ByVal resourceLocator As Uri)
            XamlLoader.Load(component, resourceLocator)
        End Sub

        ''' <summary>
        ''' The plug-in starts the application from the package at xapSource.
        ''' </summary>
        Public Sub Start(ByVal xapSource As Uri)
            Host.Source = xapSource
            RaiseEvent Startup(Me, New StartupEventArgs())
        End Sub

        ''' <summary>
        ''' The page is left.
        ''' </summary>
        Public Sub [Stop]()
            RaiseEvent [Exit](Me, EventArgs.Empty)
        End Sub

        Friend Function ReportUnhandled(ByVal ex As Exception) As Boolean
            Dim e As New ApplicationUnhandledExceptionEventArgs(ex)
            RaiseEvent UnhandledException(Me, e)
            Return e.Handled
        End Function
    End Class

    Public Class Deployment
        Public Shared ReadOnly Property Current As New Deployment()
        Public ReadOnly Property Dispatcher As New Threading.Dispatcher()
    End Class

    Public NotInheritable Class MessageBox
        ''' <summary>
        ''' Prints the message, and for OKCancel reads the user's answer (OK or Cancel) as a line.
        ''' </summary>
        Public Shared Function Show(ByVal messageBoxText As String, ByVal caption As String, ByVal button As MessageBoxButton) As MessageBoxResult
            Console.WriteLine("MessageBox " & caption & ": " & messageBoxText)
            If button = MessageBoxButton.OK Then Return MessageBoxResult.OK
            Dim answer As String = Console.ReadLine()
            ' Any line but OK, including a blank line or end of input, counts as Cancel; the real
            ' MessageBox shows a dialog and returns the button the user clicks.
            Return If(String.Equals(answer?.Trim(), "OK", StringComparison.OrdinalIgnoreCase), MessageBoxResult.OK, MessageBoxResult.Cancel)
        End Function
    End Class

    Public Interface IDataObject
        Function GetData(ByVal format As String) As Object
        Function GetFormats() As String()
    End Interface

    Public Class DataObject
        Implements IDataObject
        Private ReadOnly _Format As String
        Private ReadOnly _Data As Object
        Public Sub New(ByVal format As String, ByVal data As Object)
            _Format = format
            _Data = data
        End Sub
        Public Function GetData(ByVal format As String) As Object Implements IDataObject.GetData
            Return If(format = _Format, _Data, Nothing)
        End Function
        Public Function GetFormats() As String() Implements IDataObject.GetFormats
            Return {_Format}
        End Function
    End Class

End Namespace

Namespace System.Windows.Interop
    Public Class SilverlightHost
        Public Property Source As Uri
    End Class
End Namespace

Namespace System.Windows.Data
    Public Interface IValueConverter
        Function Convert(ByVal value As Object, ByVal targetType As Type, ByVal parameter As Object, ByVal culture As Globalization.CultureInfo) As Object
        Function ConvertBack(ByVal value As Object, ByVal targetType As Type, ByVal parameter As Object, ByVal culture As Globalization.CultureInfo) As Object
    End Interface

    Public Class Binding
        Public Property Path As String
        Public Property Converter As IValueConverter
        ''' <summary>
        ''' Mode is a string and is never read, unlike Silverlight's BindingMode, which decides
        ''' whether changes flow back to the source.
        ''' </summary>
        Public Property Mode As String

        ''' <summary>
        ''' The value at Path of source (source itself without a Path), through the Converter.
        ''' </summary>
        Friend Function Evaluate(ByVal source As Object) As Object
            Dim value As Object = source
            ' Only a single property name works as a path: a dotted or indexed path finds no
            ' property and throws, unlike Silverlight's property paths.
            If Not String.IsNullOrEmpty(Path) Then value = source.GetType().GetProperty(Path).GetValue(source)
            ' The converter gets Object as target type and no parameter, unlike Silverlight, which
            ' passes the target property's type and the ConverterParameter.
            If Converter IsNot Nothing Then value = Converter.Convert(value, GetType(Object), Nothing, Globalization.CultureInfo.CurrentCulture)
            Return value
        End Function
    End Class
End Namespace

Namespace System.Windows.Media
    Public MustInherit Class ImageSource
    End Class
End Namespace

Namespace System.Windows.Media.Imaging
    Public Class BitmapImage
        Inherits ImageSource
        Public Property UriSource As Uri
        Public Sub New(ByVal uriSource As Uri)
            Me.UriSource = uriSource
        End Sub
    End Class
End Namespace
