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
        Summary = 1
        Column = 2
        Group = 3
        Row = 4
        AutoFilter = 5
        Header = 6
    End Enum

    Public Enum GridMultiSelectMode
        RowSelect = 0
        CellSelect = 1
        CheckBoxRowSelect = 2
    End Enum

    Public Enum GridEditingMode
        [Default] = 0
        Inplace = 1
        EditForm = 2
        EditFormInplace = 3
        EditFormInplaceHideCurrentRow = 4
    End Enum

    Public Enum DrawFocusRectStyle
        None = 0
        CellFocus = 1
        RowFocus = 2
        RowFullFocus = 3
    End Enum

    Public Enum NewItemRowPosition
        None = 0
        Top = 1
        Bottom = 2
    End Enum

    Public Enum EditFormModifiedAction
        [Default] = 0
        Save = 1
        Cancel = 2
        [Nothing] = 3
    End Enum

    Public Enum ShowButtonModeEnum
        [Default] = 0
        ShowAlways = 1
        ShowForFocusedCell = 2
        ShowForFocusedRow = 3
        ShowOnlyInEditor = 4
    End Enum

    Partial Public Class GridOptionsBehavior
        Inherits ColumnViewOptionsBehavior
        Public Property AllowGroupExpandAnimation As DefaultBoolean
        Public Property EditFormModifiedAction As EditFormModifiedAction
    End Class

    Partial Public Class GridOptionsView
        Inherits ColumnViewOptionsView
        Public Property ShowIndicator As Boolean = True
        Public Property ShowGroupPanel As Boolean = True
        Public Property ShowColumnHeaders As Boolean = True
        Public Property ShowHorizontalLines As DefaultBoolean = DefaultBoolean.Default
        Public Property ShowVerticalLines As DefaultBoolean = DefaultBoolean.Default
        Public Property ShowFooter As Boolean
        Public Property ShowGroupedColumns As Boolean
        Public Property ShowAutoFilterRow As Boolean
        Public Property ShowDetailButtons As Boolean = True
        Public Property ShowPreview As Boolean
        Public Property ShowBands As Boolean = True
        Public Property ColumnAutoWidth As Boolean = True
        Public Property RowAutoHeight As Boolean
        Public Property AllowCellMerge As Boolean
        Public Property AllowHtmlDrawHeaders As Boolean
        Public Property AllowHtmlDrawGroups As Boolean = True
        Public Property EnableAppearanceEvenRow As Boolean
        Public Property EnableAppearanceOddRow As Boolean
        Public Property FocusRectStyle As DrawFocusRectStyle = DrawFocusRectStyle.CellFocus
        Public Property NewItemRowPosition As NewItemRowPosition
        Public Property GroupDrawMode As Integer
        Public Property ShowGroupExpandCollapseButtons As Boolean = True
        Public Property AllowGlyphSkinning As Boolean
        Public Property HeaderFilterButtonShowMode As Integer
        Public Property BestFitMaxRowCount As Integer = -1
        Public Property ColumnHeaderAutoHeight As DefaultBoolean
        Public Property ShowChildrenInGroupPanel As Boolean
        Public Property WaitAnimationOptions As Integer
        Public Property GroupFooterShowMode As Integer
        Public Property ShowErrorPanel As DefaultBoolean
    End Class

    Partial Public Class GridOptionsSelection
        Inherits ColumnViewOptionsSelection
    End Class

    Partial Public Class GridOptionsEditForm
        Public Property ShowOnDoubleClick As DefaultBoolean
        Public Property ShowOnEnterKey As DefaultBoolean
        Public Property ShowOnF2Key As DefaultBoolean
        Public Property ActionOnModifiedRowChange As EditFormModifiedAction
        Public Property FormCaptionFormat As String
        Public Property EditFormColumnCount As Integer = 3
        Public Property ShowUpdateCancelPanel As DefaultBoolean
        Public Property BindingMode As Integer
        Public Property PopupEditFormWidth As Integer
    End Class

    Partial Public Class GridOptionsDetail
        Public Property EnableMasterViewMode As Boolean = True
        Public Property ShowDetailTabs As Boolean = True
        Public Property AllowExpandEmptyDetails As Boolean
        Public Property SmartDetailExpand As Boolean = True
        Public Property AllowZoomDetail As Boolean = True
        Public Property EnableDetailToolTip As Boolean
    End Class

    Partial Public Class GridOptionsCustomization
        Public Property AllowColumnMoving As Boolean = True
        Public Property AllowColumnResizing As Boolean = True
        Public Property AllowFilter As Boolean = True
        Public Property AllowGroup As Boolean = True
        Public Property AllowSort As Boolean = True
        Public Property AllowQuickHideColumns As Boolean = True
        Public Property AllowRowSizing As Boolean
        Public Property AllowBandMoving As Boolean = True
        Public Property AllowBandResizing As Boolean = True
        Public Property AllowChangeBandParent As Boolean
        Public Property AllowChangeColumnParent As Boolean
        Public Property ShowBandsInCustomizationForm As Boolean = True
        Public Property CustomizationFormSearchBoxVisible As Boolean
    End Class

    Partial Public Class GridOptionsHint
        Public Property ShowCellHints As Boolean = True
        Public Property ShowColumnHeaderHints As Boolean = True
        Public Property ShowFooterHints As Boolean = True
    End Class

    Partial Public Class GridOptionsNavigation
        Public Property AutoFocusNewRow As Boolean
        Public Property EnterMoveNextColumn As Boolean
        Public Property UseTabKey As Boolean = True
        Public Property AutoMoveRowFocus As Boolean = True
    End Class

    Partial Public Class GridOptionsPrint
        Inherits ViewPrintOptionsBase
    End Class

    Partial Public Class GridOptionsFind
        Inherits ColumnViewOptionsFind
    End Class

    Partial Public Class GridOptionsMenu
        Inherits ColumnViewOptionsMenu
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
        Public ReadOnly Property State As Integer
        Public Property HighPriority As Boolean
    End Class

    Public Delegate Sub RowStyleEventHandler(sender As Object, e As RowStyleEventArgs)

    Partial Public Class RowCellStyleEventArgs
        Inherits EventArgs
        Public Sub New(rowHandle As Integer, column As GridColumn, appearance As AppearanceObject)
            Me.RowHandle = rowHandle : Me.Column = column : Me.Appearance = appearance
        End Sub
        Public ReadOnly Property RowHandle As Integer
        Public ReadOnly Property Column As GridColumn
        Public ReadOnly Property Appearance As AppearanceObject
        Public ReadOnly Property CellValue As Object
    End Class

    Public Delegate Sub RowCellStyleEventHandler(sender As Object, e As RowCellStyleEventArgs)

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

    Partial Public Class RowClickEventArgs
        Inherits MouseEventArgs
        Public Sub New(e As MouseEventArgs, rowHandle As Integer)
            MyBase.New(e.Button, e.Clicks, e.X, e.Y, e.Delta)
            Me.RowHandle = rowHandle
        End Sub
        Public ReadOnly Property RowHandle As Integer
        Public Property Handled As Boolean
    End Class

    Partial Public Class RowCellClickEventArgs
        Inherits RowClickEventArgs
        Public Sub New(e As MouseEventArgs, rowHandle As Integer, column As GridColumn)
            MyBase.New(e, rowHandle)
            Me.Column = column
        End Sub
        Public ReadOnly Property Column As GridColumn
        Public Property CellValue As Object
    End Class

    Partial Public Class CalcRowHeightEventArgs
        Inherits EventArgs
        Public Property RowHandle As Integer
        Public Property RowHeight As Integer
    End Class

    ''' <summary>A table view with grouping, find panel, row styles and column menus.</summary>
    Partial Public Class GridView
        Inherits ColumnView

        Public Sub New()
        End Sub
        Public Sub New(grid As GridControl)
            GridControl = grid
        End Sub

        Public Shadows ReadOnly Property OptionsBehavior As GridOptionsBehavior
            Get
                Return _behavior
            End Get
        End Property
        Private ReadOnly _behavior As New GridOptionsBehavior
        Public ReadOnly Property OptionsView As New GridOptionsView
        Public ReadOnly Property OptionsEditForm As New GridOptionsEditForm
        Public ReadOnly Property OptionsDetail As New GridOptionsDetail
        Public ReadOnly Property OptionsCustomization As New GridOptionsCustomization
        Public ReadOnly Property OptionsHint As New GridOptionsHint
        Public ReadOnly Property OptionsNavigation As New GridOptionsNavigation
        Public ReadOnly Property GroupSummary As New GridGroupSummaryItemCollection
        Public Property GroupFormat As String = "{0}: [#image]{1} {2}"
        Public Property IndicatorWidth As Integer = -1
        Public Property RowHeight As Integer = -1
        Public Property ColumnPanelRowHeight As Integer = -1
        Public Property GroupRowHeight As Integer = -1
        Public Property PreviewFieldName As String
        Public Property LevelIndent As Integer = -1
        Public Property HorzScrollVisibility As ScrollVisibility = ScrollVisibility.Auto
        Public Property VertScrollVisibility As ScrollVisibility = ScrollVisibility.Auto
        Public Property FixedLineWidth As Integer = 2
        Public Property ScrollStyle As Integer
        Public Property ChildGridLevelName As String

        Public Event PopupMenuShowing As PopupMenuShowingEventHandler
        Public Event RowStyle As RowStyleEventHandler
        Public Event RowCellStyle As RowCellStyleEventHandler
        Public Event GroupLevelStyle As GroupLevelStyleEventHandler
        Public Event CustomDrawGroupRow As RowObjectCustomDrawEventHandler
        Public Event CustomDrawRowIndicator As RowObjectCustomDrawEventHandler
        Public Event CustomDrawCell As RowCellCustomDrawEventHandler
        Public Event CustomDrawColumnHeader As EventHandler
        Public Event CustomDrawFooterCell As EventHandler
        Public Event RowClick As EventHandler(Of RowClickEventArgs)
        Public Event RowCellClick As EventHandler(Of RowCellClickEventArgs)
        Public Event CalcRowHeight As EventHandler(Of CalcRowHeightEventArgs)
        Public Event MasterRowExpanded As EventHandler
        Public Event ColumnFilterChanged2 As EventHandler
        Public Event CustomSummaryCalculate As EventHandler(Of Data.CustomSummaryEventArgs)
        Public Event EndGrouping As EventHandler
        Public Event EndSorting As EventHandler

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

        Public ReadOnly Property GroupCount As Integer
            Get
                Return GroupedColumns.Count
            End Get
        End Property

        Public ReadOnly Property SortedColumns As List(Of GridColumn)
            Get
                Return Columns.Where(Function(c) c.SortOrder <> Data.ColumnSortOrder.None).ToList()
            End Get
        End Property

        Public ReadOnly Property VisibleColumns As List(Of GridColumn)
            Get
                Return Columns.Where(Function(c) c.Visible).OrderBy(Function(c) c.VisibleIndex).ToList()
            End Get
        End Property

        Public Function GetVisibleColumn(visibleIndex As Integer) As GridColumn
            Dim v = VisibleColumns
            Return If(visibleIndex >= 0 AndAlso visibleIndex < v.Count, v(visibleIndex), Nothing)
        End Function

        Public Function GetGroupRowValue(rowHandle As Integer) As Object
            Dim c = GroupedColumns.FirstOrDefault()
            Return If(c Is Nothing, Nothing, GetRowCellValue(rowHandle, c))
        End Function

        Public Function GetGroupRowValue(rowHandle As Integer, column As GridColumn) As Object
            Return GetRowCellValue(rowHandle, column)
        End Function

        Public Function GetGroupRowDisplayText(rowHandle As Integer) As String
            Return Convert.ToString(GetGroupRowValue(rowHandle))
        End Function

        Public Function GetRowLevel(rowHandle As Integer) As Integer
            Return 0
        End Function

        Public Function GetChildRowCount(rowHandle As Integer) As Integer
            Return 0
        End Function

        Public Function GetChildRowHandle(rowHandle As Integer, childIndex As Integer) As Integer
            Return GridControl.InvalidRowHandle
        End Function

        Public Function GetParentRowHandle(rowHandle As Integer) As Integer
            Return GridControl.InvalidRowHandle
        End Function

        Public Function GetRowExpanded(rowHandle As Integer) As Boolean
            Return True
        End Function

        Public Sub SetRowExpanded(rowHandle As Integer, expanded As Boolean)
        End Sub
        Public Sub ExpandAllGroups()
        End Sub
        Public Sub CollapseAllGroups()
        End Sub
        Public Sub ExpandMasterRow(rowHandle As Integer)
        End Sub
        Public Sub CollapseAllDetails()
        End Sub
        Public Sub ClearGrouping()
            For Each c In Columns
                c.GroupIndex = -1
            Next
            LayoutChanged()
        End Sub

        Public Sub SelectCell(rowHandle As Integer, column As GridColumn)
            SelectRow(rowHandle)
        End Sub

        Public Function GetSelectedCells() As GridCell()
            Return GetSelectedRows().SelectMany(Function(h) VisibleColumns.Select(Function(c) New GridCell(h, c))).ToArray()
        End Function

        Public Sub ShowCustomization()
            ShowColumnChooser()
        End Sub

        Public Sub ColumnsCustomization()
            ShowColumnChooser()
        End Sub

        Public Sub HideCustomization()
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

        Public Sub ShowEditForm()
            ShowEditor()
        End Sub

        Public Sub CloseEditForm()
            HideEditor()
        End Sub

        Public Sub ShowFilterEditor(column As GridColumn)
        End Sub

        Public Sub OptionsLayoutChanged()
            LayoutChanged()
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

    Partial Public Class GridCell
        Public Sub New(rowHandle As Integer, column As GridColumn)
            Me.RowHandle = rowHandle : Me.Column = column
        End Sub
        Public ReadOnly Property RowHandle As Integer
        Public ReadOnly Property Column As GridColumn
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
        GroupPanel = 6
        GroupPanelColumn = 7
        RowIndicator = 8
        RowCell = 9
        Row = 10
        RowEdge = 11
        RowGroupButton = 12
        EmptyRow = 13
        Footer = 14
        RowFooter = 15
        CustomizationForm = 16
        FilterPanel = 17
        VScrollBar = 18
        HScrollBar = 19
        Band = 20
        BandEdge = 21
        BandPanel = 22
        MasterTabPageHeader = 23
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
        Public ReadOnly Property InGroupRow As Boolean
            Get
                Return HitTest = GridHitTest.RowGroupButton
            End Get
        End Property
        Public ReadOnly Property InGroupPanel As Boolean
            Get
                Return HitTest = GridHitTest.GroupPanel
            End Get
        End Property
        Public ReadOnly Property InFooter As Boolean
            Get
                Return HitTest = GridHitTest.Footer
            End Get
        End Property
        Public ReadOnly Property InFilterPanel As Boolean
            Get
                Return HitTest = GridHitTest.FilterPanel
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
        Public Property GroupValueText As String
        Public Property Bounds As Rectangle
        Public Property ButtonBounds As Rectangle
    End Class

    Partial Public Class GridViewInfo
        Public Property View As GridView
        Public Function GetGridRowInfo(rowHandle As Integer) As Object
            Return Nothing
        End Function
    End Class
End Namespace

Namespace DevExpress.XtraGrid.Views.BandedGrid

    Partial Public Class BandedGridColumn
        Inherits GridColumn
        Public Property OwnerBand As GridBand
        Public Property RowIndex As Integer
        Public Property ColIndex As Integer
        Public Property AutoFillDown As Boolean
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

    Partial Public Class GridBandOptions
        Public Property AllowMove As Boolean = True
        Public Property AllowSize As Boolean = True
        Public Property AllowHotTrack As Boolean = True
        Public Property AllowPress As Boolean = True
        Public Property ShowCaption As Boolean = True
        Public Property ShowInCustomizationForm As Boolean = True
        Public Property FixedWidth As Boolean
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
        Public Property MinWidth As Integer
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
        Public ReadOnly Property OptionsBand As New GridBandOptions
        Public ReadOnly Property ImageOptions As New EditorsImageOptions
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
        Public ReadOnly Property RootBand As GridBand
            Get
                Return If(ParentBand Is Nothing, Me, ParentBand.RootBand)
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
        Public Overloads Function AddBand(caption As String) As GridBand
            Dim b As New GridBand With {.Caption = caption}
            Add(b)
            Return b
        End Function
        Default Public Overloads ReadOnly Property Item(name As String) As GridBand
            Get
                Return Me.FirstOrDefault(Function(b) b.Name = name)
            End Get
        End Property
        Public ReadOnly Property VisibleBandCount As Integer
            Get
                Return Me.Where(Function(b) b.Visible).Count()
            End Get
        End Property
    End Class

    Partial Public Class BandedGridOptionsView
        Inherits Grid.GridOptionsView
        Public Property ShowColumnHeaders2 As Boolean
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
        Public Property BandPanelRowHeight As Integer = -1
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

    Partial Public Class AdvBandedGridView
        Inherits BandedGridView
    End Class
End Namespace

Namespace DevExpress.XtraGrid.Views.BandedGrid.ViewInfo
    Public Enum BandedGridHitTest
        None = 0
        Column = 1
        ColumnEdge = 2
        ColumnPanel = 3
        RowIndicator = 8
        RowCell = 9
        Row = 10
        EmptyRow = 13
        Band = 20
        BandEdge = 21
        BandPanel = 22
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
        Public ReadOnly Property InBandPanel As Boolean
            Get
                Return HitTest = Grid.ViewInfo.GridHitTest.Band OrElse HitTest = Grid.ViewInfo.GridHitTest.BandPanel
            End Get
        End Property
    End Class
End Namespace

Namespace DevExpress.XtraGrid.Views.Layout
    Public Enum LayoutViewMode
        SingleRecord = 0
        Row = 1
        Column = 2
        MultiRow = 3
        MultiColumn = 4
        Carousel = 5
    End Enum

    Partial Public Class LayoutViewOptionsView
        Public Property ViewMode As LayoutViewMode
        Public Property ShowCardCaption As Boolean = True
        Public Property ShowHeaderPanel As Boolean = True
        Public Property ShowCardExpandButton As Boolean = True
        Public Property ShowCardLines As Boolean = True
        Public Property ShowFieldHints As Boolean = True
        Public Property ShowFilterPanelMode As ShowFilterPanelMode
        Public Property CardsAlignment As Integer
        Public Property AllowHotTrackFields As Boolean = True
        Public Property ShowCardFieldBorders As Boolean
        Public Property FocusRectStyle As FocusRectStyle
        Public Property ShowFieldIcons As Boolean
        Public Property AnimationType As Integer
        Public Property PartiallyVisibleCardsFillMode As Integer
        Public Property DefaultColumnCount As Integer
        Public Property ContentAlignment As ContentAlignment
        Public Property CardArrangeRule As Integer
    End Class

    Partial Public Class LayoutViewOptionsCarouselMode
        Public Property Radius As Integer
        Public Property StretchCardToViewHeight As Boolean
        Public Property StretchCardToViewWidth As Boolean
        Public Property CardCount As Integer = 10
        Public Property PitchAngle As Single
        Public Property RollAngle As Single
        Public Property BottomCardAlphaLevel As Single
        Public Property BottomCardScale As Single
        Public Property InterpolationMode As Drawing2D.InterpolationMode
    End Class

    Partial Public Class LayoutViewOptionsItemText
        Public Property TextToControlDistance As Integer = 5
        Public Property AlignMode As Integer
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
        Public Property AllowDrawBackground As Boolean = True
        Public Property TextVisible As Boolean = True
        Public Property ExpandButtonLocation As Integer
        Public Property CustomizationFormText As String
        Public Property Padding As XtraLayout.Utils.Padding
        Public ReadOnly Property Items As New List(Of Object)
        Public ReadOnly Property AppearanceGroup As New AppearanceObject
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
        Public ReadOnly Property OptionsHeaderPanel As New LayoutViewOptionsHeaderPanel
        Public ReadOnly Property OptionsSingleRecordMode As New LayoutViewOptionsSingleRecordMode
        Public ReadOnly Property OptionsMultiRecordMode As New LayoutViewOptionsMultiRecordMode
        Public Property TemplateCard As LayoutViewCard = New LayoutViewCard
        Public Property CardMinSize As Size
        Public Property CardHorzInterval As Integer
        Public Property CardVertInterval As Integer
        Public Property CardCaptionFormat As String
        Public ReadOnly Property Items As New List(Of Object)
        Public ReadOnly Property HiddenItems As New List(Of Object)
        Public Event CustomCardCaptionImage As EventHandler
        Public Event CustomFieldValueStyle As EventHandler
        Public Event PopupMenuShowing As EventHandler(Of LayoutViewPopupMenuShowingEventArgs)
        Public Overrides Function CreateColumn() As GridColumn
            Return New LayoutViewColumn
        End Function
        Public Sub ShowCustomization()
        End Sub
        Public Function CalcHitInfo(pt As Point) As LayoutViewHitInfo
            Return New LayoutViewHitInfo With {.HitPoint = pt, .View = Me, .RowHandle = FocusedRowHandle}
        End Function
    End Class

    Partial Public Class LayoutViewOptionsHeaderPanel
        Public Property ShowCustomizeButton As Boolean = True
        Public Property ShowSingleModeButton As Boolean = True
        Public Property ShowRowModeButton As Boolean = True
        Public Property ShowColumnModeButton As Boolean = True
        Public Property ShowMultiRowModeButton As Boolean = True
        Public Property ShowMultiColumnModeButton As Boolean = True
        Public Property ShowCarouselModeButton As Boolean = True
        Public Property ShowPanButton As Boolean = True
        Public Property EnableCustomizeButton As Boolean = True
    End Class

    Partial Public Class LayoutViewOptionsSingleRecordMode
        Public Property StretchCardToViewHeight As Boolean
        Public Property StretchCardToViewWidth As Boolean
        Public Property CardAlignment As Integer
    End Class

    Partial Public Class LayoutViewOptionsMultiRecordMode
        Public Property StretchCardToViewHeight As Boolean
        Public Property StretchCardToViewWidth As Boolean
        Public Property MultiColumnScrollBarOrientation As Integer
    End Class

    Partial Public Class LayoutViewHitInfo
        Inherits Base.ViewInfo.BaseHitInfo
        Public Property InCard As Boolean
        Public Property InField As Boolean
        Public Property InFieldValue As Boolean
    End Class

    Partial Public Class LayoutViewPopupMenuShowingEventArgs
        Inherits EventArgs
        Public Property Menu As DXPopupMenu
        Public Property HitInfo As LayoutViewHitInfo
        Public Property Allow As Boolean = True
    End Class

    Partial Public Class LayoutViewField
        Public Property Name As String
        Public Property Column As GridColumn
        Public Property TextVisible As Boolean = True
        Public Property Size As Size
        Public Property Location As Point
        Public Property TextLocation As Locations
        Public Property TextSize As Size
        Public ReadOnly Property AppearanceItemCaption As New AppearanceObject
        Public Property Padding As Padding
        Public Property Spacing As Padding
    End Class
End Namespace

Namespace DevExpress.XtraGrid.Views.Card
    Partial Public Class CardOptionsView
        Public Property ShowCardCaption As Boolean = True
        Public Property ShowQuickCustomizeButton As Boolean = True
        Public Property ShowFieldCaptions As Boolean = True
        Public Property ShowEmptyFields As Boolean = True
        Public Property ShowLines As Boolean = True
        Public Property ShowHorzScrollBar As Boolean = True
        Public Property ShowCardExpandButton As Boolean = True
        Public Property ShowFieldHints As Boolean = True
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
        Public Property CardCaptionFormat As String
        Public Property CardWidth As Integer = 200
        Public Property MaximumCardColumns As Integer = -1
        Public Property MaximumCardRows As Integer = -1
        Public Property FocusedCardTopFieldIndex As Integer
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
        Public Property CheckBoxColumn As GridColumn
        Public Property GroupColumn As GridColumn
        Public Property ExtraLargeImageColumn As GridColumn
        Public Property LargeImageColumn As GridColumn
        Public Property MediumImageColumn As GridColumn
        Public Property SmallImageColumn As GridColumn
        Public Property ImageIndexColumn As GridColumn
        Public Property ExtraLargeImageIndexColumn As GridColumn
        Public Property LargeImageIndexColumn As GridColumn
        Public Property MediumImageIndexColumn As GridColumn
        Public Property SmallImageIndexColumn As GridColumn
        Public Property EnabledColumn As GridColumn
    End Class

    Partial Public Class WinExplorerViewOptionsView
        Public Property Style As WinExplorerViewStyle
        Public Property ShowCheckBoxes As Boolean
        Public Property ShowExpandCollapseButtons As Boolean
        Public Property ShowViewCaption As Boolean
        Public Property AllowHtmlText As DefaultBoolean
        Public Property DrawCheckedItemsAsSelected As Boolean
        Public Property ImageLayoutMode As Utils.Drawing.ImageLayoutMode
        Public Property ShowCheckBoxInGroupCaption As Boolean
        Public Property ShowDescription As DefaultBoolean
    End Class

    Partial Public Class WinExplorerViewStyleOptions
        Public Property ItemWidth As Integer
        Public Property ImageSize As Size
        Public Property ItemHeight As Integer
        Public Property SelectionDrawMode As Integer
        Public Property ShowDescription As DefaultBoolean
        Public Property GroupCaptionButtonIndent As Padding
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
        Public Property ItemSelectionMode As Integer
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
        Public Event ContextButtonClick As EventHandler
        Friend Overrides Sub OnTableCurrentChanged()
            MyBase.OnTableCurrentChanged()
            RaiseEvent ItemClick(Me, New WinExplorerViewItemClickEventArgs(FocusedRowHandle, New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0)))
        End Sub
    End Class
End Namespace

Namespace DevExpress.XtraGrid.Views.Tile
    Partial Public Class TileView
        Inherits ColumnView
        Public ReadOnly Property ColumnSet As New Object
        Public ReadOnly Property OptionsTiles As New Object
    End Class
End Namespace
