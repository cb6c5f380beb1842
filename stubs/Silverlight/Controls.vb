' Stand-in for Silverlight's controls, the SDK's TreeView and DataGrid and the Toolkit's drag and drop
' pieces: what the page and MainPage.xaml use. Item containers and rows are made in the layout pass.
Namespace System.Windows.Controls

    ''' <summary>
    ''' Children that know their parent, so that they inherit its DataContext and name scope.
    ''' </summary>
    Public Class ElementCollection
        Inherits ObjectModel.Collection(Of FrameworkElement)
        Private ReadOnly _Owner As FrameworkElement
        Friend Sub New(ByVal owner As FrameworkElement)
            _Owner = owner
        End Sub
        Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As FrameworkElement)
            item.Parent = _Owner
            MyBase.InsertItem(index, item)
        End Sub
    End Class

    Public Class Panel
        Inherits FrameworkElement
        Public ReadOnly Property Children As ElementCollection
        Public Sub New()
            Children = New ElementCollection(Me)
        End Sub
        Friend Overrides ReadOnly Property LogicalChildren As IEnumerable(Of FrameworkElement)
            Get
                Return Children
            End Get
        End Property
    End Class

    Public Class Grid
        Inherits Panel
    End Class

    Public Class StackPanel
        Inherits Panel
    End Class

    Public Class ContentControl
        Inherits FrameworkElement
        Private _Content As Object
        Public Property Content As Object
            Get
                Return _Content
            End Get
            Set(ByVal value As Object)
                _Content = value
                If TypeOf value Is FrameworkElement Then CType(value, FrameworkElement).Parent = Me
            End Set
        End Property
        Friend Overrides ReadOnly Property LogicalChildren As IEnumerable(Of FrameworkElement)
            Get
                Return If(TypeOf _Content Is FrameworkElement, {CType(_Content, FrameworkElement)}, New FrameworkElement() {})
            End Get
        End Property
    End Class

    Public Class UserControl
        Inherits ContentControl
    End Class

    Public Class Button
        Inherits ContentControl
        Public Event Click(ByVal sender As Object, ByVal e As RoutedEventArgs)
        ''' <summary>
        ''' The user clicks the button.
        ''' </summary>
        Public Sub PerformClick()
            RaiseEvent Click(Me, New RoutedEventArgs With {.OriginalSource = Me})
        End Sub
    End Class

    Public Class TextBlock
        Inherits FrameworkElement
        Public Property Text As String = ""
    End Class

    Public Class TextBox
        Inherits FrameworkElement
        Public Property Text As String = ""
    End Class

    Public Class Image
        Inherits FrameworkElement
        Public Property Source As Media.ImageSource
        ''' <summary>
        ''' ImageFailed is never raised, since this stub loads nothing from Source, unlike
        ''' Silverlight, which raises it when the image source cannot be loaded.
        ''' </summary>
        Public Event ImageFailed(ByVal sender As Object, ByVal e As ExceptionRoutedEventArgs)
    End Class

    Public Class GridSplitter
        Inherits FrameworkElement
    End Class

    Public Class ToolTipService
        Public Shared ReadOnly ToolTipProperty As DependencyProperty = DependencyProperty.RegisterAttached("ToolTip", GetType(Object), GetType(ToolTipService), Nothing)
    End Class

    Public Class ItemsControl
        Inherits FrameworkElement
        Private _ItemsSource As IEnumerable
        Protected Dirty As Boolean
        Public Property ItemTemplate As DataTemplate
        Public Property ItemsSource As IEnumerable
            Get
                Return _ItemsSource
            End Get
            Set(ByVal value As IEnumerable)
                ' Containers are rebuilt only when ItemsSource is assigned again; unlike
                ' Silverlight, a collection that raises CollectionChanged is not watched, so
                ' adding to or removing from it changes nothing here.
                _ItemsSource = value
                Dirty = True
                Deployment.Current.Dispatcher.InvalidateLayout()
                OnItemsSourceChanged()
            End Set
        End Property
        Protected Overridable Sub OnItemsSourceChanged()
        End Sub
        ''' <summary>
        ''' The layout pass makes the containers for a new ItemsSource.
        ''' </summary>
        Friend Overridable Sub Layout()
        End Sub
    End Class

    Public Class TreeViewItem
        Inherits FrameworkElement
        Friend TreeView As TreeView
        Friend Items As New List(Of TreeViewItem)
        Private _Header As FrameworkElement
        Private _IsSelected As Boolean
        Public Property Header As Object
            Get
                Return _Header
            End Get
            Set(ByVal value As Object)
                ' The header must be an element: a string or other plain object throws
                ' InvalidCastException, and Nothing throws on the next line, unlike Silverlight,
                ' which accepts any object as Header.
                _Header = CType(value, FrameworkElement)
                _Header.Parent = Me
            End Set
        End Property
        Public Property IsSelected As Boolean
            Get
                Return _IsSelected
            End Get
            Set(ByVal value As Boolean)
                If value <> _IsSelected Then TreeView.Select(If(value, Me, Nothing))
            End Set
        End Property
        Friend Sub MarkSelected(ByVal value As Boolean)
            _IsSelected = value
        End Sub
        Friend Overrides ReadOnly Property LogicalChildren As IEnumerable(Of FrameworkElement)
            Get
                Return New FrameworkElement() {_Header}.Concat(Items)
            End Get
        End Property
    End Class

    Public Class TreeView
        Inherits ItemsControl
        Friend Items As New List(Of TreeViewItem)
        Private _Selected As TreeViewItem
        Public Event SelectedItemChanged(ByVal sender As Object, ByVal e As RoutedPropertyChangedEventArgs(Of Object))

        Public ReadOnly Property SelectedItem As Object
            Get
                Return _Selected?.DataContext
            End Get
        End Property

        Protected Overrides Sub OnItemsSourceChanged()
            If _Selected IsNot Nothing Then Me.Select(Nothing)
        End Sub

        Friend Sub [Select](ByVal container As TreeViewItem)
            Dim old As Object = SelectedItem
            _Selected?.MarkSelected(False)
            _Selected = container
            _Selected?.MarkSelected(True)
            RaiseEvent SelectedItemChanged(Me, New RoutedPropertyChangedEventArgs(Of Object)(old, SelectedItem))
        End Sub

        Friend Overrides Sub Layout()
            If Not Dirty Then Return
            Dirty = False
            Items = MakeContainers(ItemsSource, Me)
        End Sub

        ''' <summary>
        ''' A container an item, its header from ItemTemplate and its children from the template's
        ''' ItemsSource.
        ''' </summary>
        Private Function MakeContainers(ByVal source As IEnumerable, ByVal parent As FrameworkElement) As List(Of TreeViewItem)
            Dim containers As New List(Of TreeViewItem)
            If source Is Nothing Then Return containers
            Dim template As HierarchicalDataTemplate = TryCast(ItemTemplate, HierarchicalDataTemplate)
            For Each item As Object In source
                ' Without an ItemTemplate this line throws, unlike Silverlight, which shows each
                ' item's text; the same template also serves every depth, since this stub's
                ' HierarchicalDataTemplate has no ItemTemplate of its own for child levels.
                Dim container As New TreeViewItem With {.TreeView = Me, .Parent = parent, .Header = ItemTemplate.LoadContent()}
                If template?.ItemsSource IsNot Nothing Then container.Items = MakeContainers(CType(template.ItemsSource.Evaluate(item), IEnumerable), container)
                container.DataContext = item
                containers.Add(container)
            Next
            Return containers
        End Function

        Friend Overrides ReadOnly Property LogicalChildren As IEnumerable(Of FrameworkElement)
            Get
                Return Items
            End Get
        End Property
    End Class

    Public Module TreeViewExtensions
        ''' <summary>
        ''' The first container, depth first, that match accepts, or Nothing.
        ''' </summary>
        Public Function FindContainer(ByVal view As TreeView, ByVal match As Func(Of TreeViewItem, Boolean)) As TreeViewItem
            Return FindIn(view.Items, match)
        End Function
        Private Function FindIn(ByVal items As List(Of TreeViewItem), ByVal match As Func(Of TreeViewItem, Boolean)) As TreeViewItem
            For Each item In items
                If match(item) Then Return item
                Dim found As TreeViewItem = FindIn(item.Items, match)
                If found IsNot Nothing Then Return found
            Next
            Return Nothing
        End Function
    End Module

    Public Enum DataGridEditAction
        Cancel
        Commit
    End Enum

    Public MustInherit Class DataGridColumn
        Public Property Header As Object
        Friend MustOverride Function GenerateElement() As FrameworkElement
    End Class

    Public Class DataGridTextColumn
        Inherits DataGridColumn
        Public Property Binding As Data.Binding
        Friend Overrides Function GenerateElement() As FrameworkElement
            Dim cell As New TextBlock()
            cell.AddBinding("Text", Binding)
            Return cell
        End Function
    End Class

    Public Class DataGridTemplateColumn
        Inherits DataGridColumn
        Public Property CellTemplate As DataTemplate
        Friend Overrides Function GenerateElement() As FrameworkElement
            Return CType(CellTemplate.LoadContent(), FrameworkElement)
        End Function
    End Class

    Public Class DataGridRow
        Inherits FrameworkElement
        Public ReadOnly Property Cells As New List(Of FrameworkElement)
        Friend Overrides ReadOnly Property LogicalChildren As IEnumerable(Of FrameworkElement)
            Get
                Return Cells
            End Get
        End Property
    End Class

    Public Class DataGridCellEditEndingEventArgs
        Inherits EventArgs
        Public ReadOnly Property Column As DataGridColumn
        Public ReadOnly Property Row As DataGridRow
        Public ReadOnly Property EditingElement As FrameworkElement
        Public ReadOnly Property EditAction As DataGridEditAction
        Public Property Cancel As Boolean
        Public Sub New(ByVal column As DataGridColumn, ByVal row As DataGridRow, ByVal editingElement As FrameworkElement, ByVal editAction As DataGridEditAction)
            Me.Column = column
            Me.Row = row
            Me.EditingElement = editingElement
            Me.EditAction = editAction
        End Sub
    End Class

    Public Class DataGrid
        Inherits ItemsControl
        ''' <summary>
        ''' Ignored here: Layout builds cells only from Columns, so with no declared columns each
        ''' row is empty, unlike Silverlight, which generates a column per item property when this
        ''' is True.
        ''' </summary>
        Public Property AutoGenerateColumns As Boolean = True
        Public ReadOnly Property Columns As New List(Of DataGridColumn)
        Public ReadOnly Property Rows As New List(Of DataGridRow)
        Public Event CellEditEnding(ByVal sender As Object, ByVal e As DataGridCellEditEndingEventArgs)

        Friend Overrides Sub Layout()
            If Not Dirty Then Return
            Dirty = False
            Rows.Clear()
            If ItemsSource Is Nothing Then Return
            For Each item As Object In ItemsSource
                Dim row As New DataGridRow With {.Parent = Me, .DataContext = item}
                For Each column In Columns
                    Dim cell As FrameworkElement = column.GenerateElement()
                    cell.Parent = row
                    row.Cells.Add(cell)
                Next
                row.UpdateBindings()
                Rows.Add(row)
            Next
        End Sub

        ''' <summary>
        ''' The user ends editing a text cell with text: CellEditEnding, then, unless cancelled, the
        ''' text goes to the bound property.
        ''' </summary>
        Public Sub CommitEdit(ByVal row As DataGridRow, ByVal column As DataGridTextColumn, ByVal text As String)
            Dim e As New DataGridCellEditEndingEventArgs(column, row, New TextBox With {.Text = text}, DataGridEditAction.Commit)
            RaiseEvent CellEditEnding(Me, e)
            ' The text is stored as is through reflection, with no converter, no type conversion
            ' and no heed to Binding.Mode, so a bound property not of type String throws, unlike
            ' Silverlight's two-way binding, which converts the text.
            If Not e.Cancel Then row.DataContext.GetType().GetProperty(column.Binding.Path).SetValue(row.DataContext, text)
        End Sub

        Friend Overrides ReadOnly Property LogicalChildren As IEnumerable(Of FrameworkElement)
            Get
                Return Rows
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Toolkit: a drop target around a control; the user's drop raises Drop.
    ''' </summary>
    Public Class DragDropTarget
        Inherits ContentControl
        ''' <summary>
        ''' Drop is raised whether or not AllowDrop is set, unlike Silverlight, which delivers drops
        ''' only to elements that allow them.
        ''' </summary>
        Public Property AllowDrop As Boolean
        Public Event Drop(ByVal sender As Object, ByVal e As Microsoft.Windows.DragEventArgs)
        Public Sub PerformDrop(ByVal e As Microsoft.Windows.DragEventArgs)
            RaiseEvent Drop(Me, e)
        End Sub
    End Class

    Public Class TreeViewDragDropTarget
        Inherits DragDropTarget
    End Class

    Public Class DataGridDragDropTarget
        Inherits DragDropTarget
    End Class

    ''' <summary>
    ''' Toolkit: what is dragged; Data holds one Selection an item.
    ''' </summary>
    Public Class ItemDragEventArgs
        Inherits EventArgs
        Public Property Data As Object
    End Class

    Public Class Selection
        Public Property Item As Object
    End Class

End Namespace

Namespace System.Windows.Controls.Primitives
    Public Class Popup
        Inherits FrameworkElement
        Private _Child As FrameworkElement
        Public Property IsOpen As Boolean
        Public Property Child As FrameworkElement
            Get
                Return _Child
            End Get
            Set(ByVal value As FrameworkElement)
                _Child = value
                value.Parent = Me
            End Set
        End Property
        Friend Overrides ReadOnly Property LogicalChildren As IEnumerable(Of FrameworkElement)
            Get
                Return If(_Child Is Nothing, New FrameworkElement() {}, {_Child})
            End Get
        End Property
    End Class
End Namespace

Namespace Microsoft.Windows
    Public Class DragEventArgs
        Inherits System.Windows.RoutedEventArgs
        Public Property Data As System.Windows.IDataObject
    End Class
End Namespace

Namespace DC.FileUpload
    ''' <summary>
    ''' Stand-in for DC.FileUpload's control: Upload sends a file's name and bytes to UploadUrl and
    ''' raises UploadCompleted once the server has answered.
    ''' </summary>
    Public Class FileUploadControl
        Inherits System.Windows.FrameworkElement
        Public Property UploadUrl As Uri
        Public Event UploadCompleted(ByVal sender As Object, ByVal e As EventArgs)

        ''' <summary>
        ''' The user uploads the file at path.
        ''' </summary>
        Public Sub Upload(ByVal path As String)
            Dim context As Threading.SynchronizationContext = Threading.SynchronizationContext.Current
            Dim address As New Uri(UploadUrl.AbsoluteUri & "&name=" & Uri.EscapeDataString(IO.Path.GetFileName(path)))
            Dim content As New Net.Http.ByteArrayContent(IO.File.ReadAllBytes(path))
            context.OperationStarted()
            Threading.Tasks.Task.Run(
                Sub()
                    Try
                        Using http As New Net.Http.HttpClient()
                            http.PostAsync(address, content).Result.EnsureSuccessStatusCode()
                        End Using
                        context.Post(Sub(state) RaiseEvent UploadCompleted(Me, EventArgs.Empty), Nothing)
                    Catch ex As Exception
                        Console.WriteLine("upload failed: " & ex.GetBaseException().Message)
                    Finally
                        context.OperationCompleted()
                    End Try
                End Sub)
        End Sub
    End Class
End Namespace
