''' <summary>
''' The page in the stand-in browser against WebServer on a site made for each test: each test
''' starts both, types the user's actions and reads what the browser prints.
''' </summary>
Public Class PageTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit makes a new instance for each test, so each test gets its own WebServerFixture and
    ''' site, which Dispose stops.
    ''' </summary>
    Private ReadOnly _Server As New WebServerFixture()

    Public Sub Dispose() Implements IDisposable.Dispose
        _Server.Dispose()
    End Sub

    Private Function Browse(ByVal query As String, ByVal ParamArray actions() As String) As String
        ' Runs the built Browser on the page's address plus the query, e.g. "?domain=dom" opens
        ' Default.aspx?domain=dom.
        Dim start As New ProcessStartInfo("dotnet", """" & Site.Built("Browser", "net10.0", "Browser.dll") & """ """ & _Server.Address & "Default.aspx" & query & """") With {
            .UseShellExecute = False, .RedirectStandardInput = True, .RedirectStandardOutput = True}
        Using browser As Process = Process.Start(start)
            ' The actions go one per line, and input is then closed so the browser runs them all
            ' and exits; the output is read to its end before WaitForExit, so a full pipe cannot
            ' hold the browser.
            browser.StandardInput.Write(String.Join(vbLf, actions) & vbLf)
            browser.StandardInput.Close()
            Dim output As String = browser.StandardOutput.ReadToEnd()
            browser.WaitForExit()
            Return output
        End Using
    End Function

    Private Function Disk(ByVal relative As String) As String
        Return Path.Combine(_Server.Root, relative)
    End Function

    <Fact>
    Public Sub OpensTheTreeThatEachQueryFormSelects()
        ' With no query the tree starts at the site root: dom is selected (*), a folder with
        ' content gets the Full style, and a.txt is previewed by its text icon with btnSelect
        ' collapsed outside the modal.
        Dim all As String = Browse("", "show")
        Assert.Contains("tree:" & vbLf & "  * dom [TreeViewNodeStyleFull]" & vbLf & "    type [TreeViewNodeStyleFull]" & vbLf & "      sub [TreeViewNodeStyleFull]" & vbLf & "  other [TreeViewNodeStyleEmpty]" & vbLf & "files:" & vbLf & "  preview " & _Server.Address & "Images/Mediatypes/text.png | a.txt | btnSelect (collapsed) btnDelete" & vbLf & "Status: " & vbLf & "Path: " & _Server.Root & "\dom" & vbLf, all)
        Assert.Contains("tree:" & vbLf & "  * dom [TreeViewNodeStyleFull]" & vbLf & "    type [", Browse("?domain=dom", "show"))
        ' Each added query key starts the tree one level lower; b.jpg is previewed from its own
        ' URL.
        Assert.Contains("tree:" & vbLf & "  * type [TreeViewNodeStyleFull]" & vbLf & "    sub [TreeViewNodeStyleFull]" & vbLf & "files:" & vbLf & "  preview " & _Server.Address & "dom/type/b.jpg | b.jpg", Browse("?domain=dom&type=type", "show"))
        Assert.Contains("tree:" & vbLf & "  * sub [TreeViewNodeStyleFull]" & vbLf & "files:" & vbLf & "  preview " & _Server.Address & "Images/Mediatypes/pdf.png | c.pdf", Browse("?domain=dom&type=type&subtype=sub", "show"))
        ' Once both folders are gone from disk, a refresh leaves the tree, the file list and the
        ' status empty.
        Directory.Delete(Disk("dom"), True)
        Directory.Delete(Disk("other"), True)
        Browse("", "click BtnRefresh")
        Assert.StartsWith("tree:" & vbLf & "files:" & vbLf & "Status: " & vbLf, Browse("", "show"))
    End Sub

    <Fact>
    Public Sub SelectingAFolderShowsItsFilesAndItsPath_ShortenedWhenLong()
        ' The folder deeper makes the path longer than 50 characters, so the second show gives the
        ' shortened form.
        Directory.CreateDirectory(Disk("dom/type/sub/deeper"))
        Dim shown As String = Browse("", "select sub", "show", "select deeper", "show")
        Assert.Contains("  * sub [", shown)
        Assert.Contains("| c.pdf |", shown)
        Assert.Contains("Path: " & Disk("dom/type") & "\sub" & vbLf, shown)
        Dim full As String = Disk("dom/type/sub") & "\deeper"
        ' A long path is shown as "..." and its last 50 characters, with the whole path in
        ' PathTooltip.
        Assert.Contains("Path: ..." & full.Substring(full.Length - 50) & vbLf & "PathTooltip: " & full & vbLf, shown)
    End Sub

    <Fact>
    Public Sub RefreshShowsWhatChangedOnDiskAndKeepsTheFolderSelected()
        ' The first browse selects type before new.txt exists; the second must show new.txt only
        ' after BtnRefresh, with type still selected.
        Browse("", "select type")
        File.WriteAllText(Disk("dom/type/new.txt"), "")
        Dim shown As String = Browse("", "select type", "show", "click BtnRefresh", "show")
        Dim before As String = shown.Substring(0, shown.IndexOf("end"))
        Assert.DoesNotContain("new.txt", before)
        Assert.Contains("    * type [TreeViewNodeStyleFull]", shown.Substring(before.Length))
        Assert.Contains("| new.txt |", shown.Substring(before.Length))
    End Sub

    <Fact>
    Public Sub AddsAFolderInTheCurrentOne_ABlankOrOwnNameMakesNoCall()
        ' Two spaces, and dom as the current folder's own name, each leave the status empty and
        ' the popup open with the typed text; only "made" is added.
        Dim shown As String = Browse("", "click BtnAddFolder", "type TbAddFolder  ", "click BtnAddFolderOK", "type TbAddFolder dom", "click BtnAddFolderOK", "show", "type TbAddFolder made", "click BtnAddFolderOK", "show")
        Assert.Contains("Status: " & vbLf, shown)
        Assert.Contains("open: PopupAddFolder TbAddFolder=dom BtnAddFolderOK", shown)
        Assert.Contains("Status: Folder made added", shown)
        Assert.Contains("    made [TreeViewNodeStyleEmpty]", shown)
        ' The folder list shows that no folder was made for the blank name or for dom.
        Assert.Equal({"made", "type"}, Directory.GetDirectories(Disk("dom")).Select(AddressOf Path.GetFileName).OrderBy(Function(n) n))
    End Sub

    <Fact>
    Public Sub RenamesTheFolderAndKeepsItSelected()
        ' The popup opens filled with the current name; the renamed folder stays selected, and
        ' b.jpg moves with it.
        Dim shown As String = Browse("", "select type", "click BtnRenameFolder", "show", "type TbFolderName kind", "click BtnFolderNameOK", "show")
        Assert.Contains("open: PopupFolderName TbFolderName=type BtnFolderNameOK", shown)
        Assert.Contains("    * kind [TreeViewNodeStyleFull]", shown)
        Assert.True(File.Exists(Disk("dom/kind/b.jpg")))
    End Sub

    <Fact>
    Public Sub DeletesTheFolderOnOK_KeepsItOnCancel()
        ' Cancel answers the confirm box and leaves the folder on disk.
        Browse("", "select sub", "click BtnDeleteFolder", "Cancel")
        Assert.True(Directory.Exists(Disk("dom/type/sub")))
        Dim shown As String = Browse("", "select sub", "click BtnDeleteFolder", "OK", "show")
        Assert.Contains("MessageBox Verwijderen?: Weet je zeker dat je het map wilt verwijderen?", shown)
        Assert.Contains("Status: Folder sub deleted", shown)
        ' After the delete the selection moves up to dom.
        Assert.Contains("  * dom [TreeViewNodeStyleFull]", shown)
        Assert.False(Directory.Exists(Disk("dom/type/sub")))
    End Sub

    <Fact>
    Public Sub RenamesAFileInTheGrid_AnUnchangedNameMakesNoCall()
        ' An unchanged name leaves the status empty; a new name renames the file on disk.
        Assert.Contains("Status: " & vbLf, Browse("", "edit a.txt a.txt", "show"))
        Assert.Contains("| z.txt |", Browse("", "edit a.txt z.txt", "show"))
        Assert.True(File.Exists(Disk("dom/z.txt")))
    End Sub

    <Fact>
    Public Sub DeletesAFileOnOK_KeepsItOnCancel()
        ' Cancel on the confirm box keeps the file; OK deletes it and sets the status.
        Browse("", "row a.txt btnDelete", "Cancel")
        Assert.True(File.Exists(Disk("dom/a.txt")))
        Assert.Contains("Status: File a.txt deleted", Browse("", "row a.txt btnDelete", "OK", "show"))
        Assert.False(File.Exists(Disk("dom/a.txt")))
    End Sub

    <Fact>
    Public Sub DragsAFileAndAFolderOntoATreeFolder()
        ' Dropping on other moves a.txt and the whole type folder there, so other turns Full and
        ' lists type.
        Dim shown As String = Browse("", "drag a.txt other", "drag type other", "select other", "show")
        Assert.True(File.Exists(Disk("other/a.txt")))
        Assert.True(File.Exists(Disk("other/type/b.jpg")))
        Assert.Contains("  * other [TreeViewNodeStyleFull]" & vbLf & "    type [", shown)
    End Sub

    <Fact>
    Public Sub UploadsIntoTheCurrentFolder()
        ' The file to upload lies beside the site root under a fresh name, so no tree holds it
        ' before the upload.
        Dim upload As String = Path.Combine(_Server.Root, "..", Guid.NewGuid().ToString("N") & ".txt")
        File.WriteAllText(upload, "uploaded")
        Dim shown As String = Browse("", "select sub", "click BtnUpload", "upload " & upload, "show")
        Assert.Equal("uploaded", File.ReadAllText(Disk("dom/type/sub/" & Path.GetFileName(upload))))
        Assert.Contains("| " & Path.GetFileName(upload) & " |", shown)
        ' &, # and + each carry meaning in a URL, so the file reaches this folder only if the page
        ' escapes the path it sends to FileUpload.ashx.
        Directory.CreateDirectory(Disk("other/a&b#c+d"))
        Browse("", "click BtnRefresh", "select a&b#c+d", "click BtnUpload", "upload " & upload)
        Assert.True(File.Exists(Disk("other/a&b#c+d/" & Path.GetFileName(upload))))
    End Sub

    <Fact>
    Public Sub PicksAFileForTheCallerAndCloses()
        File.WriteAllText(Disk("dom/it's.txt"), "")
        ' OpenModal=T shows btnSelect; picking a file sets returnValue to its path from the site
        ' root and closes the window.
        Dim modal As String = Browse("?OpenModal=T", "show", "row a.txt btnSelect", "show")
        Assert.Contains("| a.txt | btnSelect btnDelete", modal)
        Assert.EndsWith("set returnValue = /dom/a.txt" & vbLf & "invoke close" & vbLf, modal)
        ' With CKEditorFuncNum the page calls the opener's CKEDITOR.tools.callFunction with that
        ' number and the file's path, escapes each quote with a backslash, and closes.
        Assert.Equal("eval: window.opener.CKEDITOR.tools.callFunction('1\'2', 'dom/it\'s.txt', '');" & vbLf & "invoke close" & vbLf,
                     Browse("?CKEditorFuncNum=1'2", "row it's.txt btnSelect"))
    End Sub

    <Fact>
    Public Sub AFailedCallShowsThePageErrorText_AnUnhandledOneIsReportedToThePage()
        ' sub is deleted on disk after a first browse, yet the second browse still selects it and
        ' asks to delete it; the failed call puts its error text in the status.
        Browse("", "select sub")
        Directory.Delete(Disk("dom/type/sub"), True)
        Assert.Contains("Status: error on add in service", Browse("", "select sub", "click BtnDeleteFolder", "OK", "show"))
        ' An unknown domain fails to load; clicking BtnRenameFolder then throws in the page, and
        ' that error is passed to the host page through eval.
        Dim missing As String = Browse("?domain=missing", "show", "click BtnRenameFolder")
        Assert.Contains("Status: error on load in service", missing)
        Assert.Contains("eval: throw new Error(""Unhandled Error in Silverlight Application ", missing)
    End Sub
End Class
