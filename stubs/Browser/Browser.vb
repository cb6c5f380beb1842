''' <summary>
''' Stand-in for a browser with the Silverlight plug-in: "Browser PAGE-URL" opens the page, starts
''' SLFileManager's App from the page's ClientBin/SLFileManager.xap and runs the UI thread. Each line
''' of standard input is a user's action, run once the page is idle:
'''   show | click NAME | type NAME TEXT | select FOLDER | edit FILE NEWNAME | row FILE BUTTON |
'''   drag NAME FOLDER | upload PATH
''' The page closes at the end of input, or when it closes its window.
''' </summary>
Module Browser

    Private Page As FrameworkElement

    Sub Main(ByVal args() As String)
        Dim address As New Uri(args(0))
        HtmlPage.Open(address)
        Dim dispatcher As Threading.Dispatcher = Deployment.Current.Dispatcher
        Dim app As SLFileManager.App = Nothing
        dispatcher.BeginInvoke(Sub()
                                   app = New SLFileManager.App()
                                   app.Start(New Uri(address, "ClientBin/SLFileManager.xap"))
                                   Page = app.RootVisual
                               End Sub)
        Do
            dispatcher.RunUntilIdle()
            If HtmlPage.Window.IsClosed Then Exit Do
            Dim line As String = Console.ReadLine()
            If line Is Nothing Then Exit Do
            If line.Trim() <> "" Then dispatcher.BeginInvoke(Sub() Act(line.Trim()))
        Loop
        ' The App is stopped on the UI thread, and the queue is drained once more, so work its
        ' shutdown posts still runs before the program exits.
        dispatcher.BeginInvoke(Sub() app.Stop())
        dispatcher.RunUntilIdle()
    End Sub

    Private Sub Act(ByVal line As String)
        Dim words As String() = line.Split({" "c}, 3)
        Dim arg As String = If(words.Length > 1, words(1), "")
        Dim rest As String = If(words.Length > 2, words(2), "")
        Select Case words(0)
            Case "show"
                Show()
            Case "click"
                CType(Page.FindName(arg), Button).PerformClick()
            Case "type"
                ' The whole text is set in one step, not typed key by key as a user in a real
                ' browser would type it.
                CType(Page.FindName(arg), TextBox).Text = rest
            Case "select"
                Folder(arg).IsSelected = True
            Case "edit"
                ' The new name always goes into the grid's first text column of the row for FILE,
                ' committed directly without the cell first being clicked into edit mode.
                Named(Of DataGrid)("DGfiles").CommitEdit(Row(arg), Named(Of DataGrid)("DGfiles").Columns.OfType(Of DataGridTextColumn)().First(), rest)
            Case "row"
                CType(Elements(Row(arg)).First(Function(e) e.Name = rest), Button).PerformClick()
            Case "drag"
                Dim row As DataGridRow = Named(Of DataGrid)("DGfiles").Rows.FirstOrDefault(Function(r) r.DataContext._FileName = arg)
                Dim item As Object = If(row IsNot Nothing, row.DataContext, Folder(arg).DataContext)
                Dim dragged As New ItemDragEventArgs With {.Data = New List(Of Selection) From {New Selection With {.Item = item}}}
                ' Only the drop is performed, onto the header of the target folder. None of the
                ' drag-start or drag-over steps that a real mouse drag goes through happen first.
                Named(Of TreeViewDragDropTarget)("TVDragDrop").PerformDrop(New Microsoft.Windows.DragEventArgs With {
                    .OriginalSource = Folder(rest).Header, .Data = New DataObject("ItemDragEventArgs", dragged)})
            Case "upload"
                Named(Of DC.FileUpload.FileUploadControl)("FileUploadCtrl").Upload(arg)
            Case Else
                Console.WriteLine("unknown action: " & line)
        End Select
    End Sub

    Private Function Named(Of T)(ByVal name As String) As T
        Return CType(Page.FindName(name), T)
    End Function

    Private Function Folder(ByVal name As String) As TreeViewItem
        Return TreeViewExtensions.FindContainer(Named(Of TreeView)("TVFolders"), Function(t) t.DataContext._FolderName = name)
    End Function

    Private Function Row(ByVal fileName As String) As DataGridRow
        Return Named(Of DataGrid)("DGfiles").Rows.First(Function(r) r.DataContext._FileName = fileName)
    End Function

    Private Iterator Function Elements(ByVal element As FrameworkElement) As IEnumerable(Of FrameworkElement)
        Yield element
        For Each child In element.LogicalChildren
            For Each e In Elements(child)
                Yield e
            Next
        Next
    End Function

    ''' <summary>
    ''' Prints the page: the tree (the selected folder marked *, each folder's style), the grid's
    ''' rows, Status, Path with its tooltip, and the open popups.
    ''' </summary>
    Private Sub Show()
        Console.WriteLine("tree:")
        ShowFolders(Named(Of TreeView)("TVFolders").Items, "  ")
        Console.WriteLine("files:")
        For Each r In Named(Of DataGrid)("DGfiles").Rows
            Console.WriteLine("  " & String.Join(" | ", r.Cells.Select(AddressOf Describe)))
        Next
        Console.WriteLine("Status: " & Named(Of TextBlock)("Status").Text)
        Console.WriteLine("Path: " & Named(Of TextBlock)("Path").Text)
        Console.WriteLine("PathTooltip: " & Named(Of TextBlock)("PathTooltip").Text)
        For Each popup In {Named(Of Popup)("PopupUpload"), Named(Of Popup)("PopupFolderName"), Named(Of Popup)("PopupAddFolder")}.Where(Function(p) p.IsOpen)
            Console.WriteLine("open: " & popup.Name & " " & Describe(popup.Child))
        Next
        Console.WriteLine("end")
    End Sub

    Private Sub ShowFolders(ByVal items As List(Of TreeViewItem), ByVal indent As String)
        For Each item In items
            Dim header As TextBlock = CType(item.Header, TextBlock)
            Dim style As String = Application.Current.Resources.FirstOrDefault(Function(r) r.Value Is header.Style).Key
            Console.WriteLine(indent & If(item.IsSelected, "* ", "") & header.Text & " [" & style & "]")
            ShowFolders(item.Items, indent & "  ")
        Next
    End Sub

    Private Function Describe(ByVal element As FrameworkElement) As String
        Select Case True
            Case TypeOf element Is TextBlock
                Return CType(element, TextBlock).Text
            Case TypeOf element Is TextBox
                Return element.Name & "=" & CType(element, TextBox).Text
            Case TypeOf element Is Image
                Dim source = CType(CType(element, Image).Source, Media.Imaging.BitmapImage)
                Return "preview " & If(source Is Nothing, "none", source.UriSource.ToString())
            Case TypeOf element Is Button
                Return element.Name & If(element.Visibility = Visibility.Visible, "", " (collapsed)")
            Case TypeOf element Is Panel
                Return String.Join(" ", CType(element, Panel).Children.Select(AddressOf Describe))
        End Select
        Return ""
    End Function

End Module
