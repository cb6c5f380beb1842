' A Silverlight page for browsing and managing server folders and files through a WCF file manager
' service. FillFolderTree loads the folder tree, choosing the service call by the domain, type and
' subtype query values. The completion handler binds the tree and flags the next layout pass,
' which re-selects the current folder by path and name. Selecting a folder shows its files, its
' path and its upload target. Each add, rename, move and delete uses a fresh service client, and
' its completion handler reloads the whole tree; refresh and finished uploads reload after a
' server reset.
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Controls
Imports SLFileManager.FileManagerServiceReference
Imports System.ServiceModel
Imports System.Collections.ObjectModel
Imports System.Windows.Browser
Imports System.Windows.Controls.Primitives
Imports DC.FileUpload

Partial Public Class MainPage
    Inherits UserControl

    ''' <summary>
    ''' The tree from the last service load. Each handler that triggers a reload clears it before
    ''' calling FillFolderTree.
    ''' </summary>
    Dim treeObj As ObservableCollection(Of ServerFolder)

    ''' <summary>
    ''' These backing fields are Shared, so the query values and the current folder are kept across
    ''' tree reloads.
    ''' </summary>
    Private Shared _DomainPathName As String = Nothing
    Private Shared _TypePathName As String = Nothing
    Private Shared _SubTypePathName As String = Nothing
    Private Shared _OpenModal As Boolean = False
    Private Shared _currentFolder As ServerFolder

    ''' <summary>
    ''' Reads the "domain" query value lazily. In VB, comparing a string to Nothing with = is also
    ''' true for an empty string, so while the value is empty the query string is checked again on
    ''' each get. The getter never returns Nothing, only the value or String.Empty.
    ''' </summary>
    Private Shared Property DomainPathName() As String
        Get
            If _DomainPathName = Nothing And HtmlPage.Document.QueryString.ContainsKey("domain") Then
                _DomainPathName = HtmlPage.Document.QueryString("domain")
            End If

            If String.IsNullOrEmpty(_DomainPathName) Then
                _DomainPathName = String.Empty
            End If

            Return _DomainPathName
        End Get
        Set(value As String)
            _DomainPathName = value
        End Set
    End Property

    ''' <summary>
    ''' Works the same way as DomainPathName, but for the "type" query value.
    ''' </summary>
    Private Shared Property TypePathName() As String
        Get
            If _TypePathName = Nothing And HtmlPage.Document.QueryString.ContainsKey("type") Then
                _TypePathName = HtmlPage.Document.QueryString("type")
            End If

            If String.IsNullOrEmpty(_TypePathName) Then
                _TypePathName = String.Empty
            End If

            Return _TypePathName
        End Get
        Set(value As String)
            _TypePathName = value
        End Set
    End Property

    ''' <summary>
    ''' Works the same way as DomainPathName, but for the "subtype" query value.
    ''' </summary>
    Private Shared Property SubTypePathName() As String
        Get
            If _SubTypePathName = Nothing And HtmlPage.Document.QueryString.ContainsKey("subtype") Then
                _SubTypePathName = HtmlPage.Document.QueryString("subtype")
            End If

            If String.IsNullOrEmpty(_SubTypePathName) Then
                _SubTypePathName = String.Empty
            End If

            Return _SubTypePathName
        End Get
        Set(value As String)
            _SubTypePathName = value
        End Set
    End Property

    ''' <summary>
    ''' True when the "OpenModal" query value is "T" in any case. If the key is absent, the getter
    ''' reaches End Get and returns False, the Boolean default.
    ''' </summary>
    Private Shared Property OpenModal() As Boolean
        Get
            If HtmlPage.Document.QueryString.ContainsKey("OpenModal") Then
                Dim varValue As String = HtmlPage.Document.QueryString("OpenModal")

                If varValue.ToUpper() = "T" Then
                    _OpenModal = True
                End If

                Return _OpenModal
            End If
        End Get
        Set(value As Boolean)
            _OpenModal = value
        End Set
    End Property

    ''' <summary>
    ''' These accessors read straight through _currentFolder, so a folder must have been chosen
    ''' before they are used. The setter changes the name on the shared ServerFolder object itself.
    ''' </summary>
    Private Shared Property CurrentFolderName() As String
        Get
            Return _currentFolder._FolderName
        End Get
        Set(value As String)
            _currentFolder._FolderName = value
        End Set
    End Property

    Private Shared ReadOnly Property CurrentFolderPath() As String
        Get
            Return _currentFolder._FullPath
        End Get
    End Property

    Private Shared ReadOnly Property CurrentFolderURL() As String
        Get
            Return _currentFolder._URLPath
        End Get
    End Property

    Private Shared Property currentFolder() As ServerFolder
        Get
            Return _currentFolder
        End Get
        Set(value As ServerFolder)
            _currentFolder = value
        End Set
    End Property

    Public Sub New()
        InitializeComponent()

        FillFolderTree()
    End Sub

    ''' <summary>
    ''' Picks the most specific tree call whose query values are all non-empty. For example, a
    ''' domain and a subtype with no type fall through to GetFileTreeDomain, because the subtype is
    ''' used only together with a type. The handler is attached before the call starts, so the
    ''' result is not missed.
    ''' </summary>
    Private Sub FillFolderTree()
        Dim svc As FileManagerServiceClient = GetServiceClient()
        If Not String.IsNullOrEmpty(DomainPathName) And Not String.IsNullOrEmpty(TypePathName) And Not String.IsNullOrEmpty(SubTypePathName) Then
            AddHandler svc.GetFileTreeDomainAndTypeAndSubTypeCompleted, AddressOf GetFileTreeDomainAndTypeAndSubTypeCompleted
            svc.GetFileTreeDomainAndTypeAndSubTypeAsync(DomainPathName, TypePathName, SubTypePathName)
        Else
            If Not String.IsNullOrEmpty(DomainPathName) And Not String.IsNullOrEmpty(TypePathName) Then
                AddHandler svc.GetFileTreeDomainAndTypeCompleted, AddressOf GetFileTreeDomainAndTypeCompleted
                svc.GetFileTreeDomainAndTypeAsync(DomainPathName, TypePathName)
            Else
                If Not String.IsNullOrEmpty(DomainPathName) Then
                    AddHandler svc.GetFileTreeDomainCompleted, AddressOf GetFileTreeDomainCompleted
                    svc.GetFileTreeDomainAsync(DomainPathName)
                Else
                    AddHandler svc.GetFileTreeAllCompleted, AddressOf GetFileTreeAllCompleted
                    svc.GetFileTreeAllAsync()
                End If
            End If
        End If
        svc.CloseAsync()
    End Sub

    ''' <summary>
    ''' Each of these non-"All" handlers binds the returned list as the top level, so the result
    ''' must hold at least one folder for treeObj(0).
    ''' </summary>
    Private Sub GetFileTreeDomainAndTypeAndSubTypeCompleted(sender As Object, e As GetFileTreeDomainAndTypeAndSubTypeCompletedEventArgs)
        If e.Error IsNot Nothing Then
            Status.Text = "error on load in service"
            Return
        End If
        treeObj = e.Result
        TVFolders.ItemsSource = treeObj
        ' Containers for the new items do not exist yet, so selection is left to the next
        ' LayoutUpdated pass.
        BackFromAsyncLoad = True
        If currentFolder Is Nothing Then
            ' Only the first load, and the one after the folder is deleted, chooses a default
            ' folder. Other reloads keep the previous one.
            currentFolder = treeObj(0)
        End If
    End Sub

    Private Sub GetFileTreeDomainAndTypeCompleted(sender As Object, e As GetFileTreeDomainAndTypeCompletedEventArgs)
        If e.Error IsNot Nothing Then
            Status.Text = "error on load in service"
            Return
        End If
        treeObj = e.Result
        TVFolders.ItemsSource = treeObj
        BackFromAsyncLoad = True
        If currentFolder Is Nothing Then
            currentFolder = treeObj(0)
        End If
    End Sub

    Private Sub GetFileTreeDomainCompleted(sender As Object, e As GetFileTreeDomainCompletedEventArgs)
        If e.Error IsNot Nothing Then
            Status.Text = "error on load in service"
            Return
        End If
        treeObj = e.Result
        TVFolders.ItemsSource = treeObj
        BackFromAsyncLoad = True
        If currentFolder Is Nothing Then
            currentFolder = treeObj(0)
        End If
    End Sub

    Private Sub GetFileTreeAllCompleted(sender As Object, e As GetFileTreeAllCompletedEventArgs)
        If e.Error IsNot Nothing Then
            Status.Text = "error on load in service"
            Return
        End If
        ' The root returned by this call is hidden and its children become the top level. A root
        ' with no subfolders leaves no folder to choose.
        treeObj = e.Result
        TVFolders.ItemsSource = treeObj(0)._SubFolders
        BackFromAsyncLoad = True
        If currentFolder Is Nothing AndAlso treeObj(0)._SubFolders IsNot Nothing AndAlso treeObj(0)._SubFolders.Count > 0 Then
            currentFolder = treeObj(0)._SubFolders(0)
        End If
    End Sub

    ''' <summary>
    ''' Set by each load handler and cleared by the first LayoutUpdated after it, so re-selection
    ''' happens once per load.
    ''' </summary>
    Private BackFromAsyncLoad As Boolean = False

    ''' <summary>
    ''' LayoutUpdated fires often. Without the flag, the selection would be forced back on every
    ''' layout pass. The reloaded tree holds new objects from the service response, so the folder is
    ''' matched by path and name rather than by reference.
    ''' </summary>
    Private Sub TVFolders_LayoutUpdated(sender As Object, e As EventArgs) Handles TVFolders.LayoutUpdated
        If BackFromAsyncLoad Then
            If currentFolder IsNot Nothing Then SelectFolder(CurrentFolderPath, CurrentFolderName)
            BackFromAsyncLoad = False
        End If
    End Sub

    ''' <summary>
    ''' Searches the tree's item containers for a ServerFolder whose _FullPath and _FolderName both
    ''' match. If none is found, the selection is left unchanged.
    ''' </summary>
    Public Sub SelectFolder(serverPath As String, serverName As String)
        Dim treeViewItem As TreeViewItem = TreeViewExtensions.FindContainer(TVFolders, Function(t) CType(t.DataContext, ServerFolder)._FullPath = serverPath And CType(t.DataContext, ServerFolder)._FolderName = serverName)
        If treeViewItem IsNot Nothing Then
            treeViewItem.IsSelected = True
        End If
    End Sub

    ''' <summary>
    ''' NewValue is Nothing when the selection is cleared, for example when ItemsSource is replaced.
    ''' The guard keeps the previous current folder for the re-selection. currentFolder must be set
    ''' before SetPath and SetUploadPath, because both read it.
    ''' </summary>
    Private Sub TVFolders_SelectedItemChanged(sender As Object, e As RoutedPropertyChangedEventArgs(Of Object)) Handles TVFolders.SelectedItemChanged
        Dim objNewItem As ServerFolder = CType(e.NewValue, ServerFolder)
        If objNewItem Is Nothing Then Return
        currentFolder = objNewItem
        DGfiles.ItemsSource = objNewItem._Files
        SetPath()
        SetUploadPath()
    End Sub

    ''' <summary>
    ''' Only the folder path length is tested. For example, a 60-character path plus "\img" gives 64
    ''' characters, shown as "..." plus the last 50. A 48-character path with a long name is shown
    ''' in full. The tooltip always shows the full text.
    ''' </summary>
    Private Sub SetPath()
        If CurrentFolderPath.Length > 50 Then
            Path.Text = "..." & Right(CurrentFolderPath & "\" & CurrentFolderName, 50)
            PathTooltip.Text = CurrentFolderPath & "\" & CurrentFolderName
        Else
            Path.Text = CurrentFolderPath & "\" & CurrentFolderName
            PathTooltip.Text = CurrentFolderPath & "\" & CurrentFolderName
        End If
    End Sub

    ''' <summary>
    ''' Points the upload control at FileUpload.ashx beside the hosting page. The URL-style folder
    ''' path is passed as an escaped query value; for example, "files/docs" and "img" become
    ''' "files%2Fdocs%2Fimg".
    ''' </summary>
    Sub SetUploadPath()
        Dim sCasesPath As String
        Dim sStartPath As String = Application.Current.Host.Source.ToString()
        sCasesPath = sStartPath.Substring(0, sStartPath.IndexOf("ClientBin"))

        FileUploadCtrl.UploadUrl = New Uri(HtmlPage.Document.DocumentUri, "FileUpload.ashx?path=" & Uri.EscapeDataString(CurrentFolderURL & "/" & CurrentFolderName))
    End Sub

    ''' <summary>
    ''' The drop target must be a TextBlock whose DataContext is the target ServerFolder. The
    ''' dragged items come from the first data format as ItemDragEventArgs, and any item that is not
    ''' a ServerFile is treated as a ServerFolder.
    ''' </summary>
    Private Sub TVDragDrop_Drop(sender As Object, e As Microsoft.Windows.DragEventArgs) Handles TVDragDrop.Drop
        If e.OriginalSource.GetType() Is GetType(TextBlock) Then
            Dim folder As ServerFolder = CType(CType(e.OriginalSource, TextBlock).DataContext, ServerFolder)

            Dim ditem As ItemDragEventArgs = CType(e.Data.GetData(e.Data.GetFormats()(0)), ItemDragEventArgs)
            Dim lstData = ditem.Data

            For Each item In lstData
                If item.item.GetType() Is GetType(ServerFile) Then 'file
                    Dim SelectedFile As ServerFile = CType(item.item, ServerFile)
                    ' A file whose _FullPath already equals the target's path plus name is already
                    ' in that folder, so no move is sent. Each moved item gets its own client, and
                    ' each completion reloads the tree.
                    If Not SelectedFile._FullPath = folder._FullPath & "\" & folder._FolderName Then
                        Dim svc As FileManagerServiceClient = GetServiceClient()
                        AddHandler svc.UpdateFileCompleted, AddressOf UpdateFileCompleted
                        svc.UpdateFileAsync(SelectedFile._FullPath, SelectedFile._OrigFileName, _
                                            folder._FullPath & "\" & folder._FolderName, SelectedFile._FileName)
                        svc.CloseAsync()
                    End If
                Else   'folder
                    Dim SelectedFolder As ServerFolder = CType(item.item, ServerFolder)
                    ' A folder's _FullPath is its parent path, so dropping it onto its current
                    ' parent sends nothing. A moved folder keeps its name.
                    If Not (SelectedFolder._FullPath = folder._FullPath & "\" & folder._FolderName) Then
                        Dim svc As FileManagerServiceClient = GetServiceClient()
                        AddHandler svc.UpdateFolderCompleted, AddressOf UpdateFolderCompleted
                        svc.UpdateFolderAsync(SelectedFolder._FullPath, SelectedFolder._FolderName, _
                                            folder._FullPath & "\" & folder._FolderName, SelectedFolder._FolderName)
                        svc.CloseAsync()
                    End If
                End If
            Next
        End If
    End Sub

    Public Sub BtnRefresh_Click(sender As Object, e As RoutedEventArgs)
        Reset()
    End Sub

    ''' <summary>
    ''' Refresh and finished uploads both come here. The tree is reloaded only in ResetCompleted,
    ''' after the server reset is done.
    ''' </summary>
    Private Sub Reset()
        Dim svc As FileManagerServiceClient = GetServiceClient()
        AddHandler svc.ResetCompleted, AddressOf ResetCompleted
        svc.ResetAsync()
        svc.CloseAsync()
    End Sub

    Public Sub BtnUpload_Click(sender As Object, e As RoutedEventArgs)
        If PopupUpload.IsOpen Then
            PopupUpload.IsOpen = False
        Else
            PopupUpload.IsOpen = True
        End If
    End Sub

    Private Sub FileUploadCtrl_UploadCompleted(sender As Object, e As EventArgs) Handles FileUploadCtrl.UploadCompleted
        Reset()
    End Sub

    ''' <summary>
    ''' The tree is reloaded whether or not the reset reported an error.
    ''' </summary>
    Private Sub ResetCompleted(sender As Object, e As ResetCompletedEventArgs)
        treeObj = Nothing
        FillFolderTree()
    End Sub

    Public Sub BtnCloseUpload_Click(sender As Object, e As RoutedEventArgs)
        PopupUpload.IsOpen = False
    End Sub

    ''' <summary>
    ''' Deletes the current folder, so a folder must be selected.
    ''' </summary>
    Public Sub BtnDeleteFolder_Click(sender As Object, e As RoutedEventArgs)
        Dim result As MessageBoxResult = MessageBox.Show("Weet je zeker dat je het map wilt verwijderen?", "Verwijderen?", MessageBoxButton.OKCancel)

        If result = MessageBoxResult.OK Then
            Dim svc As FileManagerServiceClient = GetServiceClient()
            AddHandler svc.DeleteFolderCompleted, AddressOf DeleteFolderCompleted
            svc.DeleteFolderAsync(CurrentFolderPath, CurrentFolderName)
            svc.CloseAsync()
        End If
    End Sub

    Private Sub DeleteFolderCompleted(sender As Object, e As DeleteFolderCompletedEventArgs)
        ' Whether the call failed or not, the tree is reloaded so the view matches the server. The
        ' deleted folder was the current one, so the reload chooses the default folder again.
        If e.Error Is Nothing Then
            ' e.Result is the service's status text.
            Status.Text = e.Result
            currentFolder = Nothing
        Else
            Status.Text = "error on add in service"
        End If
        treeObj = Nothing
        FillFolderTree()
    End Sub

    ''' <summary>
    ''' Toggles the rename popup. Opening it fills in the current name and closes the add popup, so
    ''' only one of the two is open.
    ''' </summary>
    Public Sub BtnRenameFolder_Click(sender As Object, e As RoutedEventArgs)
        If PopupFolderName.IsOpen Then ' folder rename
            PopupFolderName.IsOpen = False
            TbFolderName.Text = ""
        Else
            PopupFolderName.IsOpen = True
            TbFolderName.Text = CurrentFolderName
            PopupAddFolder.IsOpen = False
        End If
    End Sub

    Public Sub BtnFolderNameOK_Click(sender As Object, e As RoutedEventArgs)
        ' The trimmed name must be non-empty and differ from the current name. The call's
        ' arguments are built before the local rename, so the service receives the old name.
        If Not String.IsNullOrEmpty(TbFolderName.Text.Trim) AndAlso TbFolderName.Text.Trim <> CurrentFolderName Then
            Dim svc As FileManagerServiceClient = GetServiceClient()
            AddHandler svc.UpdateFolderCompleted, AddressOf UpdateFolderCompleted
            svc.UpdateFolderAsync(CurrentFolderPath, CurrentFolderName, CurrentFolderPath, TbFolderName.Text)
            svc.CloseAsync()
            ' Renaming the shared current folder in place lets the reload re-select the folder
            ' under its new name.
            CurrentFolderName = TbFolderName.Text
        End If
    End Sub

    ''' <summary>
    ''' Shared by renames and drag moves. It always reloads and resets the rename popup, even on
    ''' error.
    ''' </summary>
    Private Sub UpdateFolderCompleted(sender As Object, e As UpdateFolderCompletedEventArgs)
        If e.Error Is Nothing Then
            Status.Text = e.Result
        Else
            Status.Text = "error on add in service"
        End If
        treeObj = Nothing
        FillFolderTree()
        TbFolderName.Text = String.Empty
        PopupFolderName.IsOpen = False
    End Sub

    ''' <summary>
    ''' Toggles the add popup with an empty box and closes the rename popup.
    ''' </summary>
    Public Sub BtnAddFolder_Click(sender As Object, e As RoutedEventArgs)
        If PopupAddFolder.IsOpen Then ' folder add
            PopupAddFolder.IsOpen = False
            TbAddFolder.Text = ""
        Else
            PopupAddFolder.IsOpen = True
            TbAddFolder.Text = ""
            PopupFolderName.IsOpen = False
        End If
    End Sub

    ''' <summary>
    ''' The new folder is created under the current folder. For example, path "C:\files" and name
    ''' "docs" give parent "C:\files\docs". A name equal to the current folder's own name is
    ''' rejected.
    ''' </summary>
    Public Sub BtnAddFolderOK_Click(sender As Object, e As RoutedEventArgs)
        If Not String.IsNullOrEmpty(TbAddFolder.Text.Trim) AndAlso TbAddFolder.Text.Trim <> CurrentFolderName Then
            Dim svc As FileManagerServiceClient = GetServiceClient()
            AddHandler svc.AddFolderCompleted, AddressOf AddFolderCompleted
            svc.AddFolderAsync(CurrentFolderPath & "\" & CurrentFolderName, TbAddFolder.Text)
            svc.CloseAsync()
        End If
    End Sub

    Private Sub AddFolderCompleted(sender As Object, e As AddFolderCompletedEventArgs)
        If e.Error Is Nothing Then
            Status.Text = e.Result
        Else
            Status.Text = "error on add in service"
        End If
        treeObj = Nothing
        FillFolderTree()
        TbAddFolder.Text = String.Empty
        PopupAddFolder.IsOpen = False
    End Sub

    ''' <summary>
    ''' When the page was opened from CKEditor (CKEditorFuncNum is in the query), the file URL goes
    ''' to the opener's callFunction. Otherwise it is set as the window's returnValue with a leading
    ''' slash. In both cases the window is then closed.
    ''' </summary>
    Public Sub btnSelect_Click(sender As Object, e As RoutedEventArgs)
        Dim SelectedFile As ServerFile = CType(CType(sender, Button).DataContext, ServerFile)

        If HtmlPage.Document.QueryString.ContainsKey("CKEditorFuncNum") Then
            ' Both values are passed through JsString because they are placed inside single-quoted
            ' JavaScript literals in the evaluated code.
            HtmlPage.Window.Eval("window.opener.CKEDITOR.tools.callFunction('" & JsString(HtmlPage.Document.QueryString("CKEditorFuncNum")) & "', '" & JsString(SelectedFile._URLPath & SelectedFile._FileName) & "', '');")
        Else
            HtmlPage.Window.SetProperty("returnValue", "/" & SelectedFile._URLPath & SelectedFile._FileName)
        End If
        HtmlPage.Window.Invoke("close")
    End Sub

    ''' <summary>
    ''' Backslashes are escaped first, so the backslashes added later are not doubled. For example,
    ''' a'b\c becomes a\'b\\c. Nothing becomes an empty string.
    ''' </summary>
    Private Shared Function JsString(value As String) As String
        If value Is Nothing Then Return String.Empty
        Return value.Replace("\", "\\").Replace("'", "\'").Replace(vbCr, "\r").Replace(vbLf, "\n")
    End Function

    ''' <summary>
    ''' Only committed edits from TextBox editors are acted on. The rename stays in the same folder
    ''' and is compared against _OrigFileName, so an unchanged name sends no call.
    ''' </summary>
    Private Sub DGfiles_CellEditEnding(sender As Object, e As DataGridCellEditEndingEventArgs) Handles DGfiles.CellEditEnding
        If e.EditAction = DataGridEditAction.Commit Then
            Dim SelectedFile As ServerFile = CType(e.Row.DataContext, ServerFile)
            If e.EditingElement.GetType() Is GetType(TextBox) Then
                Dim newFileName As String = CType(e.EditingElement, TextBox).Text
                If Not SelectedFile._OrigFileName = newFileName Then
                    Dim svc As FileManagerServiceClient = GetServiceClient()
                    AddHandler svc.UpdateFileCompleted, AddressOf UpdateFileCompleted
                    svc.UpdateFileAsync(SelectedFile._FullPath, SelectedFile._OrigFileName, SelectedFile._FullPath, newFileName)
                    svc.CloseAsync()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Handles both cell renames and file drag moves, reloading the tree even on error.
    ''' </summary>
    Private Sub UpdateFileCompleted(sender As Object, e As UpdateFileCompletedEventArgs)
        If e.Error Is Nothing Then
            Status.Text = e.Result
        Else
            Status.Text = "error on update in service"
        End If
        treeObj = Nothing
        FillFolderTree()
    End Sub

    ''' <summary>
    ''' The row's ServerFile comes from the button's DataContext. The delete is sent by path and
    ''' _OrigFileName only after OK.
    ''' </summary>
    Public Sub btnDelete_Click(sender As Object, e As RoutedEventArgs)
        Dim SelectedFile As ServerFile = CType(CType(sender, Button).DataContext, ServerFile)

        Dim result As MessageBoxResult = MessageBox.Show("Weet je zeker dat je het bestand wilt verwijderen?", "Verwijderen?", MessageBoxButton.OKCancel)

        If result = MessageBoxResult.OK Then
            Dim svc As FileManagerServiceClient = GetServiceClient()
            AddHandler svc.DeleteFileCompleted, AddressOf DeleteFileCompleted
            svc.DeleteFileAsync(SelectedFile._FullPath, SelectedFile._OrigFileName)
            svc.CloseAsync()
        End If
    End Sub

    Private Sub DeleteFileCompleted(sender As Object, e As DeleteFileCompletedEventArgs)
        If e.Error Is Nothing Then
            Status.Text = e.Result
        Else
            Status.Text = "error on delete in service"
        End If
        treeObj = Nothing
        FillFolderTree()
    End Sub

    Private Sub img_ImageFailed(sender As Object, e As System.Windows.ExceptionRoutedEventArgs)

    End Sub

    ''' <summary>
    ''' Runs per row button. The Select button is shown only when the page was opened with
    ''' OpenModal=T.
    ''' </summary>
    Private Sub btnSelect_Loaded(sender As Object, e As RoutedEventArgs)
        Dim btn As Button = CType(sender, Button)
        If OpenModal Then
            btn.Visibility = Visibility.Visible
        Else
            btn.Visibility = Visibility.Collapsed
        End If
    End Sub

    Private Function GetServiceClient() As FileManagerServiceClient
        ' By default the BasicHttpBinding's security mode is None, which does not work when
        ' the services are called over https, so the security mode is set according to the scheme.
        Dim binding As New BasicHttpBinding(If(Application.Current.Host.Source.Scheme.Equals("https", StringComparison.InvariantCultureIgnoreCase), BasicHttpSecurityMode.Transport, BasicHttpSecurityMode.None))

        ' The largest size allowed, so large folder trees are not rejected for size.
        ' MaxBufferSize must match it for a buffered binding.
        binding.MaxReceivedMessageSize = Integer.MaxValue
        binding.MaxBufferSize = Integer.MaxValue

        ' The service is resolved relative to the hosting page, so it must sit in the same folder
        ' as that page.
        Dim serviceAddress = New Uri(HtmlPage.Document.DocumentUri, "FileManagerService.svc")
        Dim endPointAddress = New EndpointAddress(serviceAddress)

        ' Each operation builds its own client and closes it right after starting the call. No
        ' client is shared between calls.
        Dim Client As FileManagerServiceClient = New FileManagerServiceClient(binding, endPointAddress)
        Client.ClientCredentials.UserName.UserName = ""
        Client.ClientCredentials.UserName.Password = ""

        Return Client
    End Function

End Class
