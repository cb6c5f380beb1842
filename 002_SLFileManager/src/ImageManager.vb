Imports System.Windows.Media.Imaging
Imports System.Windows.Media
Imports System.Windows
Imports System.Windows.Controls

Public Class ImageManager
    Private Shared ReadOnly _converterUri As String = Nothing
    Shared Sub New()
        ' Read once for the whole type, so later changes to the resource are not seen.
        _converterUri = TryCast(Application.Current.Resources("ImageConverterUri"), String)
    End Sub

    Public Shared ReadOnly ImageSourceProperty As DependencyProperty = DependencyProperty.RegisterAttached("ImageSource", GetType(ImageSource), GetType(ImageManager), New PropertyMetadata(AddressOf OnImageSourceChanged))
    Public Shared Function GetImageSource(ByVal obj As DependencyObject) As ImageSource
        Return DirectCast(obj.GetValue(ImageSourceProperty), ImageSource)
    End Function
    Public Shared Sub SetImageSource(ByVal obj As DependencyObject, ByVal source As ImageSource)
        obj.SetValue(ImageSourceProperty, source)
    End Sub

    ''' <summary>
    ''' Only Image targets are handled; a null source leaves Image.Source unchanged.
    ''' </summary>
    Private Shared Sub OnImageSourceChanged(ByVal obj As DependencyObject, ByVal e As DependencyPropertyChangedEventArgs)
        Dim img As Image = TryCast(obj, Image)
        If Object.ReferenceEquals(Nothing, img) Then
            Return
        End If
        Dim source As ImageSource = GetImageSource(obj)
        If Object.ReferenceEquals(Nothing, source) Then
            Return
        End If
        ' Re-route the image request to an HttpHandler
        Dim bitmap As BitmapImage = TryCast(source, BitmapImage)
        If Not Object.ReferenceEquals(Nothing, bitmap) Then
            Dim uri As Uri = bitmap.UriSource
            If uri.IsAbsoluteUri Then
                If Not String.IsNullOrEmpty(_converterUri) Then
                    Dim isNotHttpRequest As Boolean = True
                    ' Case-sensitive match anywhere in the address, so "x.gif?y" also skips
                    ' rerouting but ".GIF" does not.
                    If uri.OriginalString.Contains(".gif") Then
                        isNotHttpRequest = False
                    End If

                    If isNotHttpRequest Then
                        bitmap.UriSource = New Uri(String.Format(_converterUri, uri.AbsoluteUri), UriKind.Absolute)
                    End If
                End If
            End If
        End If

        ' The bitmap was changed in place, so the same source object carries any rerouted address.
        img.Source = source
    End Sub
End Class
