Imports SLFileManager.FileManagerServiceReference
Imports SLFileManager.MyConverters

''' <summary>
''' The converters as App.xaml makes them, for a page served at http://site/.
''' </summary>
Public Class ConverterTests
    ''' <summary>
    ''' One App serves the whole class, so the ImageConverterUri that one test sets stays in its
    ''' Resources for any test that runs after it.
    ''' </summary>
    Private Shared ReadOnly App As SLFileManager.App = MakeApp()

    Private Shared Function MakeApp() As SLFileManager.App
        Dim made As New SLFileManager.App()
        made.Host.Source = New Uri("http://site/ClientBin/SLFileManager.xap")
        Return made
    End Function

    Private Function Preview(ByVal value As Object) As String
        Return CType(CType(App.Resources("ImageSourceConverter"), ImageSourceConverter).Convert(value, Nothing, Nothing, Nothing), System.Windows.Media.Imaging.BitmapImage).UriSource.ToString()
    End Function

    <Fact>
    Public Sub PreviewsByExtension()
        ' A ServerFile is previewed from its own URL, path then name, with the upper-case JPG
        ' kept; a plain string is taken as a file name.
        Assert.Equal("http://site/docs/photo.JPG", Preview(New ServerFile With {._URLPath = "docs/", ._FileName = "photo.JPG"}))
        ' A known extension maps to an icon whatever its case, so "DocX" gives word.png.
        Assert.Equal("http://site/Images/Mediatypes/word.png", Preview("letter.DocX"))
        ' A gif goes through ConvertGif.ashx with the name as link, and the name keeps its case,
        ' as the next line shows.
        Assert.Equal("http://site/ConvertGif.ashx?link=a.gif", Preview("a.gif"))
        Assert.Equal("http://site/ConvertGif.ashx?link=A.GIF", Preview("A.GIF"))
        ' No extension, a trailing dot, an extension with no icon or an empty name each give just
        ' the site root.
        Assert.Equal("http://site/", Preview("readme"))
        Assert.Equal("http://site/", Preview("name."))
        Assert.Equal("http://site/", Preview("tool.exe"))
        Assert.Equal("http://site/", Preview(""))
    End Sub

    <Fact>
    Public Sub ARerouteLeavesABitmapSharedByTwoImagesAsItWas()
        ' {0} is filled with the image's own URL, escaped, as the last assert shows.
        App.Resources("ImageConverterUri") = "http://site/Image.ashx?u={0}"
        Dim bitmap As New System.Windows.Media.Imaging.BitmapImage(New Uri("http://site/p.jpg"))
        Dim first As New System.Windows.Controls.Image(), second As New System.Windows.Controls.Image()
        SLFileManager.ImageManager.SetImageSource(first, bitmap)
        SLFileManager.ImageManager.SetImageSource(second, bitmap)
        Assert.Equal("http://site/p.jpg", bitmap.UriSource.ToString())
        Assert.Equal("http://site/Image.ashx?u=http%3A%2F%2Fsite%2Fp.jpg", CType(second.Source, System.Windows.Media.Imaging.BitmapImage).UriSource.AbsoluteUri)
    End Sub

    <Fact>
    Public Sub TreeNodeStyleByFiles()
        Dim converter As TreeViewNodeStyleConverter = CType(App.Resources("TreeViewNodeStyleConverter"), TreeViewNodeStyleConverter)
        ' Nothing and an empty collection both give the Empty style; a collection with one file
        ' gives the Full style.
        Assert.Same(App.Resources("TreeViewNodeStyleEmpty"), converter.Convert(Nothing, Nothing, Nothing, Nothing))
        Assert.Same(App.Resources("TreeViewNodeStyleEmpty"), converter.Convert(New ObjectModel.ObservableCollection(Of ServerFile)(), Nothing, Nothing, Nothing))
        Assert.Same(App.Resources("TreeViewNodeStyleFull"), converter.Convert(New ObjectModel.ObservableCollection(Of ServerFile) From {New ServerFile()}, Nothing, Nothing, Nothing))
        ' Assert.Same also passes on two Nothings, so this check makes sure that the Full style
        ' exists.
        Assert.NotNull(App.Resources("TreeViewNodeStyleFull"))
    End Sub
End Class
