' Turns a file name or a ServerFile bound in the view into a BitmapImage for its preview. The
' extension picks either the file's own path, for JPEG, PNG and GIF, or a fixed media-type icon
' path. That relative path is then made absolute against the site root taken from the
' application's host URL. GIF files are routed through a server handler.
Imports System.Windows.Data
Imports System.Globalization
Imports System.Windows.Media.Imaging

Namespace MyConverters
''' <summary>
''' Converter für die Darstellung von Vorschau-Bildern
''' </summary>
Public Class ImageSourceConverter
    Implements IValueConverter

    Public Function Convert(ByVal value As Object, ByVal targetType As System.Type, ByVal parameter As Object, ByVal culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.Convert
        ' Return a sample bitmap image to display standard image.
        Dim base As String
        Dim s As String = System.Windows.Application.Current.Host.Source.ToString()
        base = s.Substring(0, s.IndexOf("ClientBin"))
        Dim imageSource As String = ""
        If value.GetType() Is GetType(String) Then
            ' An empty string stays empty, so the Uri becomes the site root alone.
            If String.IsNullOrEmpty(value) Then
                imageSource = value.ToString()
            Else
                imageSource = GetImgSourceFromExt(value.ToString())
            End If
        Else
            If value.GetType() Is GetType(SLFileManager.FileManagerServiceReference.ServerFile) Then
                ' A ServerFile's path is its _URLPath followed by its _FileName. Any other type
                ' leaves the path empty.
                imageSource = GetImgSourceFromExt(DirectCast(value, SLFileManager.FileManagerServiceReference.ServerFile)._URLPath & DirectCast(value, SLFileManager.FileManagerServiceReference.ServerFile)._FileName)
            End If
        End If

        Dim tmpUri As Uri
        ' A "gif" extension in any case goes through the handler. The icon paths all end in ".png"
        ' and never take this route.
        If getExtFromFilename(imageSource).ToLower() = "gif" Then
            tmpUri = New Uri(base & "ConvertGif.ashx?link=" & Uri.EscapeDataString(imageSource), UriKind.Absolute)
        Else
            tmpUri = New Uri(base & imageSource, UriKind.Absolute)
        End If

        Return New BitmapImage(tmpUri)
    End Function

    ''' <summary>
    ''' Bestimmt anhand der Dateiendung ob ein Vorschaubild vorhanden ist oder ersetzt wird
    ''' </summary>
    Private Function GetImgSourceFromExt(ByVal filename As String) As String
        Dim ext As String = getExtFromFilename(filename)

        Select Case ext.ToLower()
            Case "jpg", "jpeg", "png", "gif"
                Return filename
            Case "wmv", "mov", "flv", "mpg", "avi", "mpeg", "divx", "ism", "asx"
                Return "Images/Mediatypes/video.png"
            Case "wma", "mp3", "fla"
                Return "Images/Mediatypes/audio.png"
            Case "txt", "css"
                Return "Images/Mediatypes/text.png"
            Case "pdf"
                Return "Images/Mediatypes/pdf.png"
            Case "html", "htm"
                Return "Images/Mediatypes/html.png"
            Case "doc", "docx"
                Return "Images/Mediatypes/word.png"
            Case "ppt", "pptx"
                Return "Images/Mediatypes/powerpoint.png"
            Case "xls", "xlsx"
                Return "Images/Mediatypes/excel.png"
            Case Else
                ' Unknown or missing extensions give an empty path.
                Return ""
        End Select
    End Function

    ''' <summary>
    ''' Bestimmt die Dateiendung einer Datei
    ''' </summary>
    Private Function getExtFromFilename(ByVal filename) As String
        ' Takes the text after the last dot, which needs at least one character before the dot and
        ' one after it. "a.tar.gz" gives "gz", while ".htaccess" and "name." both give "".
        Dim m As System.Text.RegularExpressions.Match = System.Text.RegularExpressions.Regex.Match(filename, "^.+\.([^.]+)$")
        If m.Success Then
            Return m.Groups(1).Value
        End If
        Return ""
    End Function

    Public Function ConvertBack(ByVal value As Object, ByVal targetType As System.Type, ByVal parameter As Object, ByVal culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.ConvertBack
        ' For one-way use only: a binding that writes back throws NotImplementedException.
        Throw New NotImplementedException
    End Function
End Class
End Namespace
