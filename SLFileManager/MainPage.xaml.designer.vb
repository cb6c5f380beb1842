Partial Public Class MainPage
    Inherits System.Windows.Controls.UserControl

    Friend WithEvents LayoutRoot As Global.System.Windows.Controls.Grid
    Friend WithEvents Title As Global.System.Windows.Controls.TextBlock
    Friend WithEvents BtnRefresh As Global.System.Windows.Controls.Button
    Friend WithEvents BtnDeleteFolder As Global.System.Windows.Controls.Button
    Friend WithEvents BtnRenameFolder As Global.System.Windows.Controls.Button
    Friend WithEvents BtnAddFolder As Global.System.Windows.Controls.Button
    Friend WithEvents BtnUpload As Global.System.Windows.Controls.Button
    Friend WithEvents PopupUpload As Global.System.Windows.Controls.Primitives.Popup
    Friend WithEvents FileUploadCtrl As Global.DC.FileUpload.FileUploadControl
    Friend WithEvents BtnCloseUpload As Global.System.Windows.Controls.Button
    Friend WithEvents PopupFolderName As Global.System.Windows.Controls.Primitives.Popup
    Friend WithEvents TbFolderName As Global.System.Windows.Controls.TextBox
    Friend WithEvents BtnFolderNameOK As Global.System.Windows.Controls.Button
    Friend WithEvents PopupAddFolder As Global.System.Windows.Controls.Primitives.Popup
    Friend WithEvents TbAddFolder As Global.System.Windows.Controls.TextBox
    Friend WithEvents BtnAddFolderOK As Global.System.Windows.Controls.Button
    Friend WithEvents GridContent As Global.System.Windows.Controls.Grid
    Friend WithEvents TVDragDrop As Global.System.Windows.Controls.TreeViewDragDropTarget
    Friend WithEvents TVFolders As Global.System.Windows.Controls.TreeView
    Friend WithEvents grsplSplitter As Global.System.Windows.Controls.GridSplitter
    Friend WithEvents DGDragDrop As Global.System.Windows.Controls.DataGridDragDropTarget
    Friend WithEvents DGfiles As Global.System.Windows.Controls.DataGrid
    Friend WithEvents Status As Global.System.Windows.Controls.TextBlock
    Friend WithEvents PathTitle As Global.System.Windows.Controls.TextBlock
    Friend WithEvents Path As Global.System.Windows.Controls.TextBlock
    Friend WithEvents PathTooltip As Global.System.Windows.Controls.TextBlock

    Private _contentLoaded As Boolean

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Public Sub InitializeComponent()
        If _contentLoaded Then
            Return
        End If
        _contentLoaded = True
        Global.System.Windows.Application.LoadComponent(Me, New Global.System.Uri("/SLFileManager;component/MainPage.xaml", Global.System.UriKind.Relative))
        Me.LayoutRoot = CType(Me.FindName("LayoutRoot"), Global.System.Windows.Controls.Grid)
        Me.Title = CType(Me.FindName("Title"), Global.System.Windows.Controls.TextBlock)
        Me.BtnRefresh = CType(Me.FindName("BtnRefresh"), Global.System.Windows.Controls.Button)
        Me.BtnDeleteFolder = CType(Me.FindName("BtnDeleteFolder"), Global.System.Windows.Controls.Button)
        Me.BtnRenameFolder = CType(Me.FindName("BtnRenameFolder"), Global.System.Windows.Controls.Button)
        Me.BtnAddFolder = CType(Me.FindName("BtnAddFolder"), Global.System.Windows.Controls.Button)
        Me.BtnUpload = CType(Me.FindName("BtnUpload"), Global.System.Windows.Controls.Button)
        Me.PopupUpload = CType(Me.FindName("PopupUpload"), Global.System.Windows.Controls.Primitives.Popup)
        Me.FileUploadCtrl = CType(Me.FindName("FileUploadCtrl"), Global.DC.FileUpload.FileUploadControl)
        Me.BtnCloseUpload = CType(Me.FindName("BtnCloseUpload"), Global.System.Windows.Controls.Button)
        Me.PopupFolderName = CType(Me.FindName("PopupFolderName"), Global.System.Windows.Controls.Primitives.Popup)
        Me.TbFolderName = CType(Me.FindName("TbFolderName"), Global.System.Windows.Controls.TextBox)
        Me.BtnFolderNameOK = CType(Me.FindName("BtnFolderNameOK"), Global.System.Windows.Controls.Button)
        Me.PopupAddFolder = CType(Me.FindName("PopupAddFolder"), Global.System.Windows.Controls.Primitives.Popup)
        Me.TbAddFolder = CType(Me.FindName("TbAddFolder"), Global.System.Windows.Controls.TextBox)
        Me.BtnAddFolderOK = CType(Me.FindName("BtnAddFolderOK"), Global.System.Windows.Controls.Button)
        Me.GridContent = CType(Me.FindName("GridContent"), Global.System.Windows.Controls.Grid)
        Me.TVDragDrop = CType(Me.FindName("TVDragDrop"), Global.System.Windows.Controls.TreeViewDragDropTarget)
        Me.TVFolders = CType(Me.FindName("TVFolders"), Global.System.Windows.Controls.TreeView)
        Me.grsplSplitter = CType(Me.FindName("grsplSplitter"), Global.System.Windows.Controls.GridSplitter)
        Me.DGDragDrop = CType(Me.FindName("DGDragDrop"), Global.System.Windows.Controls.DataGridDragDropTarget)
        Me.DGfiles = CType(Me.FindName("DGfiles"), Global.System.Windows.Controls.DataGrid)
        Me.Status = CType(Me.FindName("Status"), Global.System.Windows.Controls.TextBlock)
        Me.PathTitle = CType(Me.FindName("PathTitle"), Global.System.Windows.Controls.TextBlock)
        Me.Path = CType(Me.FindName("Path"), Global.System.Windows.Controls.TextBlock)
        Me.PathTooltip = CType(Me.FindName("PathTooltip"), Global.System.Windows.Controls.TextBlock)
    End Sub
End Class
