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
                    Dim reroute As Boolean = True
                    ' Match in any case anywhere in the address, so "x.gif?y" and ".GIF" also skip
                    ' rerouting.
                    If uri.OriginalString.ToLower().Contains(".gif") Then
                        reroute = False
                    End If

                    If reroute Then
                        source = New BitmapImage(New Uri(String.Format(_converterUri, Uri.EscapeDataString(uri.AbsoluteUri)), UriKind.Absolute))
                    End If
                End If
            End If
        End If

        ' A rerouted address goes into a new bitmap, so a bitmap shared by several images keeps
        ' its own address.
        img.Source = source
    End Sub
End Class
