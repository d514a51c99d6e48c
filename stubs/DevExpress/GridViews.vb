' Stand-in for DevExpress.XtraGrid.Views.Grid / BandedGrid / Layout / Card / WinExplorer / Tile: the views over a
' GridControl's rows, with their options, row-style and menu events (a right click shows the column menu).
Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms
Imports DevExpress.Utils
Imports DevExpress.Utils.Menu
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Base

Namespace DevExpress.XtraGrid.Views.Grid

    Public Enum GridMenuType
        User = 0
        Column = 2
        Group = 3
        Row = 4
        Header = 6
    End Enum

    Public Enum GridMultiSelectMode
        RowSelect = 0
        CellSelect = 1
        CheckBoxRowSelect = 2
    End Enum

    Public Enum GridEditingMode
        [Default] = 0
        EditForm = 2
    End Enum

    Public Enum DrawFocusRectStyle
        None = 0
        CellFocus = 1
    End Enum

    Partial Public Class GridOptionsBehavior
        Inherits ColumnViewOptionsBehavior
    End Class

    Partial Public Class GridOptionsView
        Inherits ColumnViewOptionsView
        Public Property ShowIndicator As Boolean = True
        Public Property ShowGroupPanel As Boolean = True
        Public Property ShowColumnHeaders As Boolean = True
        Public Property ShowHorizontalLines As DefaultBoolean = DefaultBoolean.Default
        Public Property ShowVerticalLines As DefaultBoolean = DefaultBoolean.Default
        Public Property ShowFooter As Boolean
        Public Property ShowAutoFilterRow As Boolean
        Public Property ShowBands As Boolean = True
        Public Property ColumnAutoWidth As Boolean = True
        Public Property RowAutoHeight As Boolean
        Public Property AllowCellMerge As Boolean
        Public Property AllowHtmlDrawHeaders As Boolean
        Public Property FocusRectStyle As DrawFocusRectStyle = DrawFocusRectStyle.CellFocus
        Public Property AllowGlyphSkinning As Boolean
    End Class

    Partial Public Class GridOptionsCustomization
        Public Property AllowFilter As Boolean = True
        Public Property AllowQuickHideColumns As Boolean = True
    End Class

    ''' <summary>The menu a view shows for a header, row or empty area; its items go into a context menu.</summary>
    Partial Public Class GridViewMenu
        Inherits DXPopupMenu
        Public Sub New(view As GridView)
            Me.View = view
        End Sub
        Public ReadOnly Property View As GridView
        Public Overridable Sub Init(obj As Object)
        End Sub
        Public Sub Show(pt As Point)
            ShowPopup(View.GridControl, pt)
        End Sub
    End Class

    Partial Public Class GridViewColumnMenu
        Inherits GridViewMenu
        Public Sub New(view As GridView)
            MyBase.New(view)
        End Sub
        Public Property Column As GridColumn
        Public Overrides Sub Init(obj As Object)
            Column = TryCast(obj, GridColumn)
        End Sub
    End Class

    Partial Public Class PopupMenuShowingEventArgs
        Inherits EventArgs
        Public Sub New(menuType As GridMenuType, menu As GridViewMenu, hitInfo As ViewInfo.GridHitInfo, allow As Boolean)
            Me.MenuType = menuType : Me.Menu = menu : Me.HitInfo = hitInfo : Me.Allow = allow
        End Sub
        Public ReadOnly Property MenuType As GridMenuType
        Public Property Menu As GridViewMenu
        Public ReadOnly Property HitInfo As ViewInfo.GridHitInfo
        Public Property Allow As Boolean
        Public ReadOnly Property Point As Point
            Get
                Return If(HitInfo Is Nothing, Point.Empty, HitInfo.HitPoint)
            End Get
        End Property
    End Class

    Public Delegate Sub PopupMenuShowingEventHandler(sender As Object, e As PopupMenuShowingEventArgs)

    Partial Public Class RowStyleEventArgs
        Inherits EventArgs
        Public Sub New(rowHandle As Integer, appearance As AppearanceObject)
            Me.RowHandle = rowHandle : Me.Appearance = appearance
        End Sub
        Public ReadOnly Property RowHandle As Integer
        Public ReadOnly Property Appearance As AppearanceObject
        ''' <summary>
        ''' This stub never sets State, so it stays 0 for every row. DevExpress fills it with the
        ''' row's state, such as focused or selected.
        ''' </summary>
        Public ReadOnly Property State As Integer
        Public Property HighPriority As Boolean
    End Class

    Public Delegate Sub RowStyleEventHandler(sender As Object, e As RowStyleEventArgs)

    Partial Public Class GroupLevelStyleEventArgs
        Inherits EventArgs
        Public Sub New(level As Integer, appearance As AppearanceObject)
            Me.Level = level : LevelAppearance = appearance
        End Sub
        Public ReadOnly Property Level As Integer
        Public ReadOnly Property LevelAppearance As AppearanceObject
    End Class

    Public Delegate Sub GroupLevelStyleEventHandler(sender As Object, e As GroupLevelStyleEventArgs)

    Partial Public Class CustomRowCellEditEventArgs
        Inherits Base.CustomRowCellEditEventArgs
        Public Sub New(rowHandle As Integer, column As GridColumn, item As XtraEditors.Repository.RepositoryItem)
            MyBase.New(rowHandle, column, item)
        End Sub
    End Class

    ''' <summary>A table view with grouping, find panel, row styles and column menus.</summary>
    Partial Public Class GridView
        Inherits ColumnView

        Public Sub New()
            AddHandler _behavior.EditableChanged, AddressOf RefreshData
        End Sub
        Public Sub New(grid As GridControl)
            Me.New()
            GridControl = grid
        End Sub

        Public Shadows ReadOnly Property OptionsBehavior As GridOptionsBehavior
            Get
                Return _behavior
            End Get
        End Property
        Private ReadOnly _behavior As New GridOptionsBehavior
        Public ReadOnly Property OptionsView As New GridOptionsView
        Public ReadOnly Property OptionsCustomization As New GridOptionsCustomization

        Public Event PopupMenuShowing As PopupMenuShowingEventHandler
        Public Event RowStyle As RowStyleEventHandler
        Public Event GroupLevelStyle As GroupLevelStyleEventHandler
        Public Event CustomDrawGroupRow As RowObjectCustomDrawEventHandler

        Friend Overrides ReadOnly Property ShowColumnHeadersCore As Boolean
            Get
                Return OptionsView.ShowColumnHeaders
            End Get
        End Property

        Public Overrides ReadOnly Property Editable As Boolean
            Get
                Return _behavior.Editable AndAlso Not _behavior.ReadOnly
            End Get
        End Property

        Public ReadOnly Property GroupedColumns As List(Of GridColumn)
            Get
                Return Columns.Where(Function(c) c.GroupIndex >= 0).OrderBy(Function(c) c.GroupIndex).ToList()
            End Get
        End Property

        ''' <summary>
        ''' This stub reads the row's cell in the first grouped column, whatever the group level,
        ''' and gives Nothing when no column is grouped. DevExpress instead returns the value of the
        ''' group row's own grouping column at that row's level.
        ''' </summary>
        Public Function GetGroupRowValue(rowHandle As Integer) As Object
            Dim c = GroupedColumns.FirstOrDefault()
            Return If(c Is Nothing, Nothing, GetRowCellValue(rowHandle, c))
        End Function

        Public Function GetGroupRowValue(rowHandle As Integer, column As GridColumn) As Object
            Return GetRowCellValue(rowHandle, column)
        End Function

        ''' <summary>
        ''' This stub shows a modal dialog of check boxes and applies the visibility changes only
        ''' after it closes. DevExpress opens its non-modal Customization Form, from which columns
        ''' are dragged to hide or restore them.
        ''' </summary>
        Public Sub ShowCustomization()
            ShowColumnChooser()
        End Sub

        ''' <summary>A list of the columns with check boxes that show or hide them.</summary>
        Private Sub ShowColumnChooser()
            Using f As New Form With {.Text = "Customization", .Size = New Size(260, 360), .StartPosition = FormStartPosition.CenterParent, .FormBorderStyle = FormBorderStyle.SizableToolWindow}
                Dim list As New CheckedListBox With {.Dock = DockStyle.Fill, .CheckOnClick = True}
                For Each c In Columns
                    list.Items.Add(c.GetCaption(), c.Visible)
                Next
                f.Controls.Add(list)
                f.ShowDialog(GridControl)
                BeginUpdate()
                For i = 0 To Columns.Count - 1
                    Columns(i).Visible = list.GetItemChecked(i)
                Next
                EndUpdate()
            End Using
        End Sub

        Public Function CalcHitInfo(pt As Point) As ViewInfo.GridHitInfo
            Dim hi As New ViewInfo.GridHitInfo With {.HitPoint = pt, .View = Me}
            If GridControl Is Nothing Then Return hi
            Dim t = GridControl.Table
            Dim tp = t.PointToClient(GridControl.PointToScreen(pt))
            Dim h = t.HitTest(tp.X, tp.Y)
            hi.RowHandle = If(h.RowIndex >= 0, h.RowIndex, GridControl.InvalidRowHandle)
            If h.ColumnIndex >= 0 Then hi.Column = TryCast(t.Columns(h.ColumnIndex).Tag, GridColumn)
            Select Case h.Type
                Case DataGridViewHitTestType.Cell : hi.HitTest = ViewInfo.GridHitTest.RowCell
                Case DataGridViewHitTestType.ColumnHeader : hi.HitTest = ViewInfo.GridHitTest.Column
                Case DataGridViewHitTestType.RowHeader : hi.HitTest = ViewInfo.GridHitTest.RowIndicator
                Case DataGridViewHitTestType.None : hi.HitTest = ViewInfo.GridHitTest.EmptyRow
            End Select
            Return hi
        End Function

        Public Function CalcHitInfo(x As Integer, y As Integer) As ViewInfo.GridHitInfo
            Return CalcHitInfo(New Point(x, y))
        End Function

        Friend Overrides Sub StyleRow(rowHandle As Integer, appearance As AppearanceObject)
            Dim rowApp As New AppearanceObject
            Dim e As New RowStyleEventArgs(rowHandle, rowApp)
            RaiseEvent RowStyle(Me, e)
            If rowApp.Options.UseBackColor AndAlso (e.HighPriority OrElse rowApp.Options.HighPriority OrElse Not appearance.Options.UseBackColor) Then appearance.BackColor = rowApp.BackColor
            If rowApp.Options.UseForeColor AndAlso (e.HighPriority OrElse rowApp.Options.HighPriority OrElse Not appearance.Options.UseForeColor) Then appearance.ForeColor = rowApp.ForeColor
            If rowApp.Options.UseFont Then appearance.Font = rowApp.Font
        End Sub

        ''' <summary>Raises PopupMenuShowing for the hit element and shows the items the handlers added.</summary>
        Friend Overrides Sub ShowContextMenu(pt As Point)
            ' This stub starts every menu empty, so nothing shows unless a PopupMenuShowing
            ' handler adds items. It also sends only Column, Row or User menu types. DevExpress
            ' fills the column header menu with built-in items such as sorting and grouping before
            ' raising the event.
            Dim hi = CalcHitInfo(GridControl.PointToClient(GridControl.Table.PointToScreen(pt)))
            Dim menuType As GridMenuType
            Dim menu As GridViewMenu
            If hi.InColumnPanel Then
                menuType = GridMenuType.Column
                Dim cm As New GridViewColumnMenu(Me)
                cm.Init(hi.Column)
                menu = cm
            ElseIf hi.InRow Then
                menuType = GridMenuType.Row
                menu = New GridViewMenu(Me)
            Else
                menuType = GridMenuType.User
                menu = New GridViewMenu(Me)
            End If
            Dim e As New PopupMenuShowingEventArgs(menuType, menu, hi, True)
            RaiseEvent PopupMenuShowing(Me, e)
            If e.Allow AndAlso e.Menu IsNot Nothing AndAlso e.Menu.Items.Count > 0 Then e.Menu.ShowPopup(GridControl.Table, pt)
        End Sub

        Public Overrides Function GetLayoutXml() As XElement
            Dim root = MyBase.GetLayoutXml()
            root.Add(New XElement("GridOptions", New XAttribute("ShowGroupPanel", OptionsView.ShowGroupPanel),
                New XAttribute("ColumnAutoWidth", OptionsView.ColumnAutoWidth), New XAttribute("ShowFooter", OptionsView.ShowFooter),
                New XAttribute("AllowCellMerge", OptionsView.AllowCellMerge), New XAttribute("RowAutoHeight", OptionsView.RowAutoHeight),
                New XAttribute("ShowIndicator", OptionsView.ShowIndicator), New XAttribute("ShowAutoFilterRow", OptionsView.ShowAutoFilterRow)))
            Return root
        End Function

        Public Overrides Sub ApplyLayoutXml(root As XElement)
            MyBase.ApplyLayoutXml(root)
            Dim o = root?.Element("GridOptions")
            If o Is Nothing Then Return
            If o.@ShowGroupPanel IsNot Nothing Then OptionsView.ShowGroupPanel = CBool(o.@ShowGroupPanel)
            If o.@ColumnAutoWidth IsNot Nothing Then OptionsView.ColumnAutoWidth = CBool(o.@ColumnAutoWidth)
            If o.@ShowFooter IsNot Nothing Then OptionsView.ShowFooter = CBool(o.@ShowFooter)
            If o.@AllowCellMerge IsNot Nothing Then OptionsView.AllowCellMerge = CBool(o.@AllowCellMerge)
            If o.@RowAutoHeight IsNot Nothing Then OptionsView.RowAutoHeight = CBool(o.@RowAutoHeight)
            If o.@ShowIndicator IsNot Nothing Then OptionsView.ShowIndicator = CBool(o.@ShowIndicator)
            If o.@ShowAutoFilterRow IsNot Nothing Then OptionsView.ShowAutoFilterRow = CBool(o.@ShowAutoFilterRow)
        End Sub

        Public Function CreateSplitContainer() As GridSplitContainer
            Return New GridSplitContainer With {.Grid = GridControl}
        End Function

        Public ReadOnly Property IsSplitGrid As Boolean
            Get
                Return GridControl IsNot Nothing AndAlso TypeOf GridControl.Parent Is GridSplitContainer
            End Get
        End Property
    End Class

End Namespace

Namespace DevExpress.XtraGrid.Views.Grid.ViewInfo
    Public Enum GridHitTest
        None = 0
        Column = 1
        ColumnEdge = 2
        ColumnPanel = 3
        ColumnButton = 4
        ColumnFilterButton = 5
        RowIndicator = 8
        RowCell = 9
        Row = 10
        RowGroupButton = 12
        EmptyRow = 13
        CustomizationForm = 16
        Band = 20
        Cell = 24
        Value = 25
        Caption = 26
    End Enum

    Partial Public Class GridHitInfo
        Inherits Base.ViewInfo.BaseHitInfo
        Public Property HitTest As GridHitTest
        Public ReadOnly Property InRow As Boolean
            Get
                Return RowHandle <> GridControl.InvalidRowHandle AndAlso (HitTest = GridHitTest.RowCell OrElse HitTest = GridHitTest.Row OrElse HitTest = GridHitTest.RowIndicator OrElse HitTest = GridHitTest.RowGroupButton)
            End Get
        End Property
        Public ReadOnly Property InRowCell As Boolean
            Get
                Return HitTest = GridHitTest.RowCell
            End Get
        End Property
        Public ReadOnly Property InColumn As Boolean
            Get
                Return HitTest = GridHitTest.Column OrElse HitTest = GridHitTest.ColumnEdge OrElse HitTest = GridHitTest.ColumnButton
            End Get
        End Property
        Public ReadOnly Property InColumnPanel As Boolean
            Get
                Return InColumn OrElse HitTest = GridHitTest.ColumnPanel OrElse HitTest = GridHitTest.ColumnFilterButton
            End Get
        End Property
    End Class

    ''' <summary>What a group row shows; setting GroupText changes its text.</summary>
    Partial Public Class GridGroupRowInfo
        Public Property GroupText As String
        Public Property EditValue As Object
        Public Property Column As GridColumn
        Public Property RowHandle As Integer
        Public Property Level As Integer
        Public Property Bounds As Rectangle
    End Class

End Namespace

Namespace DevExpress.XtraGrid.Views.BandedGrid

    Partial Public Class BandedGridColumn
        Inherits GridColumn
        Public Property OwnerBand As GridBand
        Public Property RowIndex As Integer
    End Class

    Partial Public Class GridBandColumnCollection
        Inherits System.Collections.ObjectModel.Collection(Of BandedGridColumn)
        Private ReadOnly _band As GridBand
        Public Sub New(band As GridBand)
            _band = band
        End Sub
        Protected Overrides Sub InsertItem(index As Integer, item As BandedGridColumn)
            item.OwnerBand = _band
            MyBase.InsertItem(index, item)
        End Sub
        Public Sub AddRange(cols As BandedGridColumn())
            For Each c In cols
                Add(c)
            Next
        End Sub
    End Class

    ''' <summary>The columns of a banded view (all bands).</summary>
    Partial Public Class BandedGridColumnCollection
        Inherits GridColumnCollection
        Public Sub New(view As ColumnView)
            MyBase.New(view)
        End Sub
        Default Public Overloads ReadOnly Property Item(index As Integer) As BandedGridColumn
            Get
                Return CType(MyBase.Item(index), BandedGridColumn)
            End Get
        End Property
        Default Public Overloads ReadOnly Property Item(fieldName As String) As BandedGridColumn
            Get
                Return TryCast(ColumnByFieldName(fieldName), BandedGridColumn)
            End Get
        End Property
    End Class

    ''' <summary>A band: a caption over a group of columns and child bands.</summary>
    Partial Public Class GridBand
        Public Sub New()
            Columns = New GridBandColumnCollection(Me)
            Children = New GridBandCollection(Nothing, Me)
        End Sub
        Public Property Name As String = String.Empty
        Public Property Caption As String = String.Empty
        Public Property CustomizationCaption As String
        Public Property Visible As Boolean = True
        Public Property VisibleIndex As Integer
        Public Property Width As Integer
        Public Property Fixed As FixedStyle
        Public Property Tag As Object
        Public Property Image As Image
        Public Property ImageIndex As Integer = -1
        Public Property ImageAlignment As StringAlignment
        Public Property RowCount As Integer = 1
        Public Property ToolTip As String
        Public Property ParentBand As GridBand
        Public Property View As BandedGridView
        Public ReadOnly Property Columns As GridBandColumnCollection
        Public ReadOnly Property Children As GridBandCollection
        Public ReadOnly Property AppearanceHeader As New AppearanceObject
        Public ReadOnly Property HasChildren As Boolean
            Get
                Return Children.Count > 0
            End Get
        End Property
        Public ReadOnly Property BandLevel As Integer
            Get
                Return If(ParentBand Is Nothing, 0, ParentBand.BandLevel + 1)
            End Get
        End Property
        Public Function GetTextCaption() As String
            Return If(String.IsNullOrEmpty(Caption), Name, Caption)
        End Function
        Public Overrides Function ToString() As String
            Return GetTextCaption()
        End Function
    End Class

    Partial Public Class GridBandCollection
        Inherits System.Collections.ObjectModel.Collection(Of GridBand)
        Private ReadOnly _view As BandedGridView
        Private ReadOnly _owner As GridBand
        Public Sub New(view As BandedGridView, owner As GridBand)
            _view = view : _owner = owner
        End Sub
        Protected Overrides Sub InsertItem(index As Integer, item As GridBand)
            item.ParentBand = _owner
            item.View = If(_view, _owner?.View)
            MyBase.InsertItem(index, item)
        End Sub
        Public Sub AddRange(bands As GridBand())
            For Each b In bands
                Add(b)
            Next
        End Sub
        Public Overloads Function Add() As GridBand
            Dim b As New GridBand
            Add(b)
            Return b
        End Function
        Default Public Overloads ReadOnly Property Item(name As String) As GridBand
            Get
                Return Me.FirstOrDefault(Function(b) b.Name = name)
            End Get
        End Property
    End Class

    ''' <summary>A grid view whose columns sit under bands; rows show as in a GridView.</summary>
    Partial Public Class BandedGridView
        Inherits Grid.GridView
        Public Sub New()
            Bands = New GridBandCollection(Me, Nothing)
        End Sub
        Public Sub New(grid As GridControl)
            Me.New()
            GridControl = grid
        End Sub
        Public ReadOnly Property Bands As GridBandCollection
        Protected Overrides Function CreateColumnCollection() As GridColumnCollection
            Return New BandedGridColumnCollection(Me)
        End Function
        Public Shadows ReadOnly Property Columns As BandedGridColumnCollection
            Get
                Return CType(MyBase.Columns, BandedGridColumnCollection)
            End Get
        End Property
        Public Overrides Function CreateColumn() As GridColumn
            Return New BandedGridColumn
        End Function
        ''' <summary>
        ''' This stub takes Band only from the hit column's owner band and never reports a hit on a
        ''' band header itself. DevExpress also detects band header hits.
        ''' </summary>
        Public Shadows Function CalcHitInfo(pt As Point) As ViewInfo.BandedGridHitInfo
            Dim g = MyBase.CalcHitInfo(pt)
            Return New ViewInfo.BandedGridHitInfo With {.HitPoint = g.HitPoint, .RowHandle = g.RowHandle, .Column = g.Column, .HitTest = g.HitTest, .View = Me,
                .Band = If(TryCast(g.Column, BandedGridColumn)?.OwnerBand, Nothing)}
        End Function
        Public Overrides Function GetLayoutXml() As XElement
            Dim root = MyBase.GetLayoutXml()
            Dim bx As New XElement("Bands")
            For Each b In Bands
                bx.Add(BandXml(b))
            Next
            root.Add(bx)
            Return root
        End Function
        Private Shared Function BandXml(b As GridBand) As XElement
            Dim x As New XElement("Band", New XAttribute("Name", b.Name), New XAttribute("Caption", b.Caption), New XAttribute("Visible", b.Visible),
                New XAttribute("Width", b.Width), New XAttribute("Fixed", b.Fixed.ToString()),
                New XAttribute("Columns", String.Join(",", b.Columns.Select(Function(c) c.FieldName))))
            For Each c In b.Children
                x.Add(BandXml(c))
            Next
            Return x
        End Function
        Public Overrides Sub ApplyLayoutXml(root As XElement)
            MyBase.ApplyLayoutXml(root)
            Dim bx = root?.Element("Bands")
            If bx Is Nothing Then Return
            For Each x In bx.Elements("Band")
                ApplyBand(x, Bands)
            Next
        End Sub
        Private Sub ApplyBand(x As XElement, coll As GridBandCollection)
            Dim b = coll(CStr(x.@Name))
            If b Is Nothing Then
                b = New GridBand With {.Name = CStr(x.@Name)}
                coll.Add(b)
            End If
            b.Caption = CStr(x.@Caption) : b.Visible = CBool(If(x.@Visible, "True")) : b.Width = CInt(If(x.@Width, "0"))
            b.Fixed = ParseEnum(Of FixedStyle)(x.@Fixed)
            For Each f In If(x.@Columns, "").Split({","c}, StringSplitOptions.RemoveEmptyEntries)
                Dim c = TryCast(Columns.ColumnByFieldName(f), BandedGridColumn)
                If c IsNot Nothing AndAlso Not b.Columns.Contains(c) Then
                    c.OwnerBand?.Columns.Remove(c)
                    b.Columns.Add(c)
                End If
            Next
            For Each cx In x.Elements("Band")
                ApplyBand(cx, b.Children)
            Next
        End Sub
    End Class

End Namespace

Namespace DevExpress.XtraGrid.Views.BandedGrid.ViewInfo
    Public Enum BandedGridHitTest
        None = 0
        Column = 1
        ColumnEdge = 2
        RowIndicator = 8
        RowCell = 9
        Row = 10
        EmptyRow = 13
        Band = 20
    End Enum

    Partial Public Class BandedGridHitInfo
        Inherits Grid.ViewInfo.GridHitInfo
        Public Property Band As GridBand
        Public Shadows Property HitTest As BandedGridHitTest
            Get
                Return CType(CInt(MyBase.HitTest), BandedGridHitTest)
            End Get
            Set(value As BandedGridHitTest)
                MyBase.HitTest = CType(CInt(value), Grid.ViewInfo.GridHitTest)
            End Set
        End Property
    End Class
End Namespace

Namespace DevExpress.XtraGrid.Views.Layout
    Public Enum LayoutViewMode
        Row = 1
        Column = 2
        Carousel = 5
    End Enum

    Partial Public Class LayoutViewOptionsView
        Public Property ViewMode As LayoutViewMode
        Public Property ShowCardCaption As Boolean = True
        Public Property ShowHeaderPanel As Boolean = True
        Public Property ShowFilterPanelMode As ShowFilterPanelMode
        Public Property FocusRectStyle As FocusRectStyle
        Public Property AnimationType As Integer
        Public Property ContentAlignment As ContentAlignment
    End Class

    Partial Public Class LayoutViewOptionsCarouselMode
        Public Property Radius As Integer
        Public Property StretchCardToViewHeight As Boolean
    End Class

    Partial Public Class LayoutViewOptionsItemText
        Public Property TextToControlDistance As Integer = 5
    End Class

    Public Enum FocusRectStyle
        [Default] = 0
        None = 1
        Card = 2
        Field = 3
        Solid = 4
    End Enum

    Partial Public Class LayoutViewCard
        Implements ISupportInitialize
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
        Public ReadOnly Property OptionsItemText As New LayoutViewOptionsItemText
        Public Property Name As String
        Public Property Text As String
        Public Property GroupBordersVisible As Boolean = True
        Public Property TextVisible As Boolean = True
        Public Property ExpandButtonLocation As Integer
        Public Property CustomizationFormText As String
        Public Property Padding As XtraLayout.Utils.Padding
        Public ReadOnly Property Items As New List(Of Object)
    End Class

    ''' <summary>A view of cards, one per row (here shown as the grid's rows).</summary>
    Partial Public Class LayoutView
        Inherits ColumnView
        Public Sub New()
        End Sub
        Public Sub New(grid As GridControl)
            GridControl = grid
        End Sub
        Public ReadOnly Property OptionsView As New LayoutViewOptionsView
        Public ReadOnly Property OptionsCarouselMode As New LayoutViewOptionsCarouselMode
        Public ReadOnly Property OptionsItemText As New LayoutViewOptionsItemText
        Public ReadOnly Property OptionsCustomization As New Grid.GridOptionsCustomization
        Public Property TemplateCard As LayoutViewCard = New LayoutViewCard
        Public Property CardMinSize As Size
        Public ReadOnly Property Items As New List(Of Object)
        Public Overrides Function CreateColumn() As GridColumn
            Return New LayoutViewColumn
        End Function
        ''' <summary>
        ''' The empty body makes this a no-op in this stub. DevExpress opens the layout view's
        ''' customization form here.
        ''' </summary>
        Public Sub ShowCustomization()
        End Sub
        ''' <summary>
        ''' This stub ignores the point and always reports the focused row. DevExpress works out
        ''' which card, if any, lies under the point.
        ''' </summary>
        Public Function CalcHitInfo(pt As Point) As LayoutViewHitInfo
            Return New LayoutViewHitInfo With {.HitPoint = pt, .View = Me, .RowHandle = FocusedRowHandle}
        End Function
    End Class

    Partial Public Class LayoutViewHitInfo
        Inherits Base.ViewInfo.BaseHitInfo
    End Class

End Namespace

Namespace DevExpress.XtraGrid.Views.Card
    Partial Public Class CardOptionsView
        Public Property ShowCardCaption As Boolean = True
    End Class

    ''' <summary>A view of cards, one per row (here shown as the grid's rows).</summary>
    Partial Public Class CardView
        Inherits ColumnView
        Public Sub New()
        End Sub
        Public Sub New(grid As GridControl)
            GridControl = grid
        End Sub
        Public ReadOnly Property OptionsView As New CardOptionsView
    End Class
End Namespace

Namespace DevExpress.XtraGrid.Views.WinExplorer
    Public Enum WinExplorerViewStyle
        [Default] = 0
        ExtraLarge = 1
        Large = 2
        Medium = 3
        Small = 4
        Tiles = 5
        List = 6
        Content = 7
    End Enum

    Partial Public Class WinExplorerViewColumns
        Public Property TextColumn As GridColumn
        Public Property DescriptionColumn As GridColumn
        Public Property GroupColumn As GridColumn
        Public Property ExtraLargeImageIndexColumn As GridColumn
        Public Property LargeImageIndexColumn As GridColumn
        Public Property MediumImageIndexColumn As GridColumn
        Public Property SmallImageIndexColumn As GridColumn
    End Class

    Partial Public Class WinExplorerViewOptionsView
        Public Property Style As WinExplorerViewStyle
        Public Property ShowCheckBoxes As Boolean
        Public Property AllowHtmlText As DefaultBoolean
        Public Property ImageLayoutMode As Utils.Drawing.ImageLayoutMode
    End Class

    Partial Public Class WinExplorerViewStyleOptions
        Public Property ItemWidth As Integer
        Public Property ImageSize As Size
    End Class

    ''' <summary>The item options of each view style.</summary>
    Partial Public Class WinExplorerViewStyleOptionsCollection
        Public ReadOnly Property ExtraLarge As New WinExplorerViewStyleOptions
        Public ReadOnly Property Large As New WinExplorerViewStyleOptions
        Public ReadOnly Property Medium As New WinExplorerViewStyleOptions
        Public ReadOnly Property Small As New WinExplorerViewStyleOptions
        Public ReadOnly Property Tiles As New WinExplorerViewStyleOptions
        Public ReadOnly Property List As New WinExplorerViewStyleOptions
        Public ReadOnly Property Content As New WinExplorerViewStyleOptions
        Public ReadOnly Property [Default] As New WinExplorerViewStyleOptions
    End Class

    Partial Public Class WinExplorerViewOptionsSelection
        Inherits ColumnViewOptionsSelection
        Public Property AllowMarqueeSelection As Boolean
    End Class

    Partial Public Class WinExplorerViewItemClickEventArgs
        Inherits EventArgs
        Public Sub New(rowHandle As Integer, mouseInfo As MouseEventArgs)
            Me.ItemInfo = New WinExplorerItemViewInfo With {.Row = New WinExplorerRow With {.RowHandle = rowHandle}}
            Me.MouseInfo = mouseInfo
        End Sub
        Public ReadOnly Property ItemInfo As WinExplorerItemViewInfo
        Public ReadOnly Property MouseInfo As MouseEventArgs
    End Class

    Partial Public Class WinExplorerItemViewInfo
        Public Property Row As WinExplorerRow
    End Class

    Partial Public Class WinExplorerRow
        Public Property RowHandle As Integer
    End Class

    ''' <summary>An explorer-like view of items (here shown as the grid's rows).</summary>
    Partial Public Class WinExplorerView
        Inherits ColumnView
        Public Sub New()
        End Sub
        Public Sub New(grid As GridControl)
            GridControl = grid
        End Sub
        Public ReadOnly Property ColumnSet As New WinExplorerViewColumns
        Public Property ExtraLargeImages As Object
        Public Property LargeImages As Object
        Public Property MediumImages As Object
        Public Property SmallImages As Object
        Public ReadOnly Property OptionsView As New WinExplorerViewOptionsView
        Public ReadOnly Property OptionsViewStyles As New WinExplorerViewStyleOptionsCollection
        Public Shadows ReadOnly Property OptionsSelection As New WinExplorerViewOptionsSelection
        Public Event ItemClick As EventHandler(Of WinExplorerViewItemClickEventArgs)
        Public Event ItemDoubleClick As EventHandler(Of WinExplorerViewItemClickEventArgs)
        ''' <summary>
        ''' This stub raises ItemClick on every change of the current row, with a fixed left-button
        ''' single-click at 0,0. DevExpress raises ItemClick only when the user clicks an item with
        ''' the mouse, so a keyboard focus change does not raise it.
        ''' </summary>
        Friend Overrides Sub OnTableCurrentChanged()
            MyBase.OnTableCurrentChanged()
            RaiseEvent ItemClick(Me, New WinExplorerViewItemClickEventArgs(FocusedRowHandle, New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0)))
        End Sub
    End Class
End Namespace

Namespace DevExpress.XtraGrid.Views.Tile
End Namespace
