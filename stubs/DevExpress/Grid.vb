' Stand-in for DevExpress.XtraGrid (GridControl, views, columns, bands, hit info, event args): a GridControl shows its
' main view's rows in a DataGridView; a view returns the bound rows by handle (focused/selected) and raises its events.
Imports System.ComponentModel
Imports System.Drawing
Imports System.IO
Imports System.Windows.Forms
Imports DevExpress.Utils
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Base

Namespace DevExpress.XtraGrid

    Partial Public Class ViewCollection
        Inherits List(Of Views.Base.BaseView)
        Public Overloads Sub AddRange(views As Views.Base.BaseView())
            MyBase.AddRange(views)
        End Sub
    End Class

    Partial Public Class GridLevelNode
        Public Property RelationName As String
        Public ReadOnly Property Nodes As New List(Of GridLevelNode)
    End Class

    ''' <summary>Shows the rows of DataSource through its MainView in a DataGridView.</summary>
    Partial Public Class GridControl
        Inherits Control
        Implements ISupportInitialize, DevExpress.XtraPrinting.IPrintable

        Friend ReadOnly Table As New DataGridView With {.Dock = DockStyle.Fill, .AllowUserToAddRows = False,
            .AllowUserToDeleteRows = False, .ReadOnly = True, .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells,
            .SelectionMode = DataGridViewSelectionMode.FullRowSelect, .AutoGenerateColumns = False, .RowHeadersVisible = False,
            .BackgroundColor = SystemColors.Window, .BorderStyle = Windows.Forms.BorderStyle.None}
        Private _dataSource As Object
        Private _mainView As BaseView
        Private _binding As Boolean

        Public Sub New()
            Controls.Add(Table)
            AddHandler Table.SelectionChanged, Sub() If Not _binding Then _mainView?.OnTableSelectionChanged()
            AddHandler Table.CurrentCellChanged, Sub() If Not _binding Then _mainView?.OnTableCurrentChanged()
            AddHandler Table.CellDoubleClick, Sub(s, e) _mainView?.RaiseDoubleClick(New DXMouseEventArgs(MouseButtons.Left, 2, 0, 0, 0))
            AddHandler Table.CellClick, Sub(s, e) _mainView?.RaiseClick(New DXMouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))
            AddHandler Table.CellValueChanged, Sub(s, e) If Not _binding Then _mainView?.OnTableCellValueChanged(e.RowIndex, e.ColumnIndex)
            AddHandler Table.KeyDown, Sub(s, e)
                                          _mainView?.RaiseKeyDown(e)
                                          OnKeyDown(e)
                                      End Sub
            AddHandler Table.MouseUp, AddressOf Table_MouseUp
            AddHandler Table.MouseDown, Sub(s, e)
                                            ' a click gives the grid the keyboard (Mono's grid does not take it by itself)
                                            If Not Table.ContainsFocus Then Table.Focus()
                                            _mainView?.RaiseMouseDown(e)
                                        End Sub
            AddHandler Table.CellFormatting, Sub(s, e) _mainView?.OnTableCellFormatting(e)
            AddHandler Table.DataError, Sub(s, e) e.ThrowException = False
            AddHandler Table.ColumnDisplayIndexChanged, Sub(s, e) If Not _binding Then _mainView?.OnTableColumnMoved(e.Column)
            AddHandler Table.ColumnWidthChanged, Sub(s, e) If Not _binding Then _mainView?.OnTableColumnWidth(e.Column)
        End Sub

        Private Sub Table_MouseUp(sender As Object, e As MouseEventArgs)
            _mainView?.RaiseMouseUp(e)
            If e.Button = MouseButtons.Right Then _mainView?.ShowContextMenu(e.Location)
        End Sub

        Public Property MenuManager As Object
        ''' <summary>
        ''' This stub never shows a navigator, whatever this is set to. In DevExpress, setting it to
        ''' true shows the grid's embedded record navigator.
        ''' </summary>
        Public Property UseEmbeddedNavigator As Boolean
        Public Property ToolTipController As ToolTipController
        Public ReadOnly Property ViewCollection As New ViewCollection
        Public ReadOnly Property RepositoryItems As New RepositoryItemCollection
        Public ReadOnly Property LevelTree As New GridLevelNode
        Public ReadOnly Property EmbeddedNavigator As New GridEmbeddedNavigator
        Public ReadOnly Property LookAndFeel As New LookAndFeel.UserLookAndFeel(Me)

        Public Property MainView As BaseView
            Get
                If _mainView Is Nothing Then MainView = New Views.Grid.GridView
                Return _mainView
            End Get
            Set(value As BaseView)
                _mainView = value
                If value IsNot Nothing Then
                    value.GridControl = Me
                    If Not ViewCollection.Contains(value) Then ViewCollection.Add(value)
                    value.RefreshData()
                End If
            End Set
        End Property

        Public ReadOnly Property DefaultView As BaseView
            Get
                Return MainView
            End Get
        End Property

        Public ReadOnly Property Views As ViewCollection
            Get
                Return ViewCollection
            End Get
        End Property

        Public Property DataMember As String

        Public Property DataSource As Object
            Get
                Return _dataSource
            End Get
            Set(value As Object)
                _dataSource = value
                MainView.OnDataSourceChanged()
            End Set
        End Property

        ''' <summary>Shows the current rows of the data source again.</summary>
        Public Sub RefreshDataSource()
            MainView.RefreshData()
        End Sub

        Friend Sub Bind(rows As IList, cols As IEnumerable(Of GridColumn), view As ColumnView)
            _binding = True
            Try
                Table.DataSource = Nothing
                Table.Columns.Clear()
                For Each c In cols
                    Dim dc As DataGridViewColumn
                    If TypeOf c.ColumnEdit Is RepositoryItemCheckEdit Then
                        dc = New DataGridViewCheckBoxColumn
                    ElseIf TypeOf c.ColumnEdit Is RepositoryItemPictureEdit Then
                        dc = New DataGridViewImageColumn With {.ImageLayout = DataGridViewImageCellLayout.Zoom}
                    Else
                        dc = New DataGridViewTextBoxColumn
                    End If
                    dc.Name = If(String.IsNullOrEmpty(c.Name), c.FieldName, c.Name)
                    dc.DataPropertyName = c.FieldName
                    dc.HeaderText = c.GetCaption()
                    dc.Tag = c
                    dc.ReadOnly = Not c.OptionsColumn.AllowEdit OrElse c.OptionsColumn.ReadOnly
                    If c.Width > 0 Then dc.Width = c.Width : dc.AutoSizeMode = DataGridViewAutoSizeColumnMode.None
                    ' Only left-fixed columns are frozen here. A right-fixed column is just placed
                    ' last by RefreshData and scrolls with the others. DevExpress keeps
                    ' right-fixed columns pinned to the grid's right edge.
                    dc.Frozen = c.Fixed = FixedStyle.Left
                    If c.ColumnEdit IsNot Nothing AndAlso TypeOf dc Is DataGridViewTextBoxColumn Then dc.ValueType = GetType(Object)
                    Table.Columns.Add(dc)
                Next
                Table.ReadOnly = Not view.Editable
                Table.MultiSelect = view.MultiSelectEnabled
                Table.ColumnHeadersVisible = view.ShowColumnHeadersCore
                Table.DataSource = rows
                ' Mono's grid sizes an AllCells column when it is added (no rows yet), not again when the rows come
                For Each dc As DataGridViewColumn In Table.Columns
                    If dc.InheritedAutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells Then Table.AutoResizeColumn(dc.Index)
                Next
            Finally
                _binding = False
            End Try
        End Sub

        ''' <summary>
        ''' Both BeginUpdate and EndUpdate are empty in this stub, so changes made between them
        ''' still redraw at once. DevExpress holds back the grid's repainting until the matching
        ''' EndUpdate.
        ''' </summary>
        Public Sub BeginUpdate()
        End Sub
        Public Sub EndUpdate()
        End Sub
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
            MainView.RefreshData()
        End Sub

        Public ReadOnly Property IsSplitGrid As Boolean
            Get
                Return TypeOf Parent Is GridSplitContainer
            End Get
        End Property

        ''' <summary>Puts the grid into a split container in its place (same parent, dock and bounds).</summary>
        Public Function CreateSplitContainer() As GridSplitContainer
            Dim sc As New GridSplitContainer With {.Grid = Me, .Dock = Dock, .Bounds = Bounds}
            Dim p = Parent
            If p IsNot Nothing Then
                p.Controls.Remove(Me)
                p.Controls.Add(sc)
            End If
            sc.Initialize()
            Return sc
        End Function

        Public Sub ShowPrintPreview()
            MainView.ShowPrintPreview()
        End Sub

        Public Sub Print()
            MainView.Print()
        End Sub

        ''' <summary>Draws the rows as text lines for printing.</summary>
        Public Function GetPrintLines() As List(Of String) Implements DevExpress.XtraPrinting.IPrintable.GetPrintLines
            Return MainView.GetTextLines(vbTab)
        End Function
    End Class

    ''' <summary>Splits a grid into two panes sharing one view (here the second pane stays hidden).</summary>
    Partial Public Class GridEmbeddedNavigator
        Public Property TextLocation As XtraEditors.NavigatorButtonsTextLocation
        Public Property Visible As Boolean
    End Class

    Partial Public Class GridSplitContainer
        Inherits Control
        Public Property Grid As GridControl
        Public Property Horizontal As Boolean
        Private _split As Boolean
        Public Sub Initialize()
            If Grid IsNot Nothing AndAlso Not Controls.Contains(Grid) Then Grid.Dock = DockStyle.Fill : Controls.Add(Grid)
        End Sub
        ''' <summary>
        ''' This only sets a flag in this stub, so the grid stays in one pane. In DevExpress,
        ''' ShowSplitView shows the second pane of the split view.
        ''' </summary>
        Public Sub ShowSplitView()
            _split = True
        End Sub
    End Class

    Public Enum ColumnFilterMode
        Value = 0
        DisplayText = 1
    End Enum

    Partial Public Class GridSummaryItem
        Public Property FieldName As String
        Public Property SummaryType As Data.SummaryItemType = Data.SummaryItemType.None
        Public Property DisplayFormat As String = String.Empty
        Public Property Tag As Object
        Public Sub New()
        End Sub
        Public Sub New(type As Data.SummaryItemType, fieldName As String, displayFormat As String)
            SummaryType = type : Me.FieldName = fieldName : Me.DisplayFormat = displayFormat
        End Sub
        Public Sub Assign(source As GridSummaryItem)
            FieldName = source.FieldName : SummaryType = source.SummaryType : DisplayFormat = source.DisplayFormat
        End Sub
    End Class

    Partial Public Class GridColumnSummaryItem
        Inherits GridSummaryItem
        Public Sub New()
        End Sub
        Public Sub New(type As Data.SummaryItemType, fieldName As String, displayFormat As String)
            MyBase.New(type, fieldName, displayFormat)
        End Sub
    End Class

End Namespace

Namespace DevExpress.Data
    Public Enum SummaryItemType
        Sum = 0
        Min = 1
        Max = 2
        Count = 3
        Average = 4
        Custom = 5
        None = 6
    End Enum

    Public Enum ColumnSortOrder
        None = 0
        Ascending = 1
        Descending = 2
    End Enum

    Partial Public Class SelectionChangedEventArgs
        Inherits EventArgs
        Public Sub New()
            Action = CollectionChangeAction.Refresh
            ControllerRow = Integer.MinValue
        End Sub
        Public Sub New(action As CollectionChangeAction, controllerRow As Integer)
            Me.Action = action
            Me.ControllerRow = controllerRow
        End Sub
        Public ReadOnly Property Action As CollectionChangeAction
        Public ReadOnly Property ControllerRow As Integer
    End Class

    Public Delegate Sub SelectionChangedEventHandler(sender As Object, e As SelectionChangedEventArgs)

End Namespace

Namespace DevExpress.XtraGrid.Columns

    Public Enum FixedStyle
        None = 0
        Left = 1
        Right = 2
    End Enum

    Partial Public Class OptionsColumn
        Public Property AllowEdit As Boolean = True
        Public Property [ReadOnly] As Boolean
        Public Property AllowMerge As DefaultBoolean = DefaultBoolean.Default
        Public Property TabStop As Boolean = True
        Public Property AllowCellMerge As DefaultBoolean = DefaultBoolean.Default
    End Class

    Partial Public Class OptionsColumnFilter
        Public Property AllowFilter As Boolean = True
    End Class

    ''' <summary>A column of a grid view: the field it shows, caption, visibility, order, width and cell editor.</summary>
    Partial Public Class GridColumn
        Inherits Component
        Private _visible As Boolean = True
        Private _visibleIndex As Integer = -1
        Private _caption As String = String.Empty
        Private _columnEdit As RepositoryItem
        Private _fieldName As String = String.Empty

        Public Sub New()
        End Sub

        Public Property Name As String = String.Empty
        Public Property View As ColumnView
        Public Property Tag As Object
        Public Property CustomizationCaption As String = String.Empty
        Public Property ToolTip As String
        Public Property Width As Integer
        Public Property MaxWidth As Integer
        Public Property Fixed As FixedStyle
        Public Property GroupIndex As Integer = -1
        Public Property SortIndex As Integer = -1
        Public Property SortOrder As Data.ColumnSortOrder
        Public Property SortMode As Integer
        Public Property FilterMode As ColumnFilterMode
        Public Property ImageIndex As Integer = -1
        Public Property Image As Image
        Public Property ImageAlignment As StringAlignment
        Public Property FilterInfo As Object
        Public ReadOnly Property OptionsColumn As New OptionsColumn
        Public ReadOnly Property OptionsFilter As New OptionsColumnFilter
        Public ReadOnly Property AppearanceCell As New AppearanceObject
        Public ReadOnly Property AppearanceHeader As New AppearanceObject
        Public ReadOnly Property DisplayFormat As New FormatInfo
        Public ReadOnly Property SummaryItem As New GridColumnSummaryItem

        Public Property FieldName As String
            Get
                Return _fieldName
            End Get
            Set(value As String)
                _fieldName = If(value, String.Empty)
                SummaryItem.FieldName = _fieldName
            End Set
        End Property

        Public Property Caption As String
            Get
                Return _caption
            End Get
            Set(value As String)
                _caption = If(value, String.Empty)
                View?.LayoutChanged()
            End Set
        End Property

        Public Property Visible As Boolean
            Get
                Return _visible
            End Get
            Set(value As Boolean)
                If _visible = value Then Return
                _visible = value
                If value AndAlso _visibleIndex < 0 AndAlso View IsNot Nothing Then _visibleIndex = View.Columns.Where(Function(c) c.Visible).Count() - 1
                If Not value Then _visibleIndex = -1
                View?.LayoutChanged()
            End Set
        End Property

        Public Property VisibleIndex As Integer
            Get
                Return If(_visible, _visibleIndex, -1)
            End Get
            Set(value As Integer)
                _visibleIndex = value
                _visible = value >= 0
                View?.LayoutChanged()
            End Set
        End Property

        Public Property ColumnEdit As RepositoryItem
            Get
                Return _columnEdit
            End Get
            Set(value As RepositoryItem)
                _columnEdit = value
                View?.LayoutChanged()
            End Set
        End Property

        Public Property ColumnEditName As String
            Get
                Return If(_columnEdit?.Name, String.Empty)
            End Get
            Set(value As String)
                Dim item = View?.GridControl?.RepositoryItems.FirstOrDefault(Function(r) r.Name = value)
                If item IsNot Nothing Then ColumnEdit = item
            End Set
        End Property

        Public Property ColumnType As Type = GetType(Object)

        Public ReadOnly Property IsVisible As Boolean
            Get
                Return Visible
            End Get
        End Property

        Public Function GetCaption() As String
            If Not String.IsNullOrEmpty(_caption) Then Return _caption
            Return SplitName(_fieldName)
        End Function

        ''' <summary>"OrderDate" shows as "Order Date".</summary>
        Friend Shared Function SplitName(name As String) As String
            If String.IsNullOrEmpty(name) Then Return String.Empty
            Return System.Text.RegularExpressions.Regex.Replace(name, "(?<=[a-z])(?=[A-Z])", " ")
        End Function

        Public Function GetBestWidth() As Integer
            Dim w = TextRenderer.MeasureText(GetCaption(), Control.DefaultFont).Width + 16
            If View IsNot Nothing Then
                For i = 0 To Math.Min(View.DataRowCount, 200) - 1
                    w = Math.Max(w, TextRenderer.MeasureText(View.GetRowCellDisplayText(i, Me), Control.DefaultFont).Width + 8)
                Next
            End If
            Return w
        End Function

        Public Sub BestFit()
            Width = GetBestWidth()
        End Sub

        Public Overrides Function ToString() As String
            Return GetCaption()
        End Function
    End Class

    Partial Public Class GridColumnCollection
        Inherits System.Collections.ObjectModel.Collection(Of GridColumn)
        Private ReadOnly _view As ColumnView

        Public Sub New(view As ColumnView)
            _view = view
        End Sub

        Default Public Overloads ReadOnly Property Item(fieldName As String) As GridColumn
            Get
                Return ColumnByFieldName(fieldName)
            End Get
        End Property

        Public Function ColumnByFieldName(fieldName As String) As GridColumn
            Return Me.FirstOrDefault(Function(c) String.Equals(c.FieldName, fieldName, StringComparison.OrdinalIgnoreCase))
        End Function

        Public Function ColumnByName(name As String) As GridColumn
            Return Me.FirstOrDefault(Function(c) c.Name = name)
        End Function

        Public Overloads Function Add() As GridColumn
            Dim c = _view.CreateColumn()
            Add(c)
            Return c
        End Function

        Public Sub AddRange(columns As GridColumn())
            For Each c In columns
                Add(c)
            Next
        End Sub

        Protected Overrides Sub InsertItem(index As Integer, item As GridColumn)
            item.View = _view
            If item.Visible AndAlso item.VisibleIndex < 0 Then item.VisibleIndex = Me.Where(Function(x) x.Visible).Count()
            MyBase.InsertItem(index, item)
            _view?.LayoutChanged()
        End Sub

        Protected Overrides Sub RemoveItem(index As Integer)
            MyBase.RemoveItem(index)
            _view?.LayoutChanged()
        End Sub

        Protected Overrides Sub ClearItems()
            MyBase.ClearItems()
            _view?.LayoutChanged()
        End Sub
    End Class

    Partial Public Class LayoutViewColumn
        Inherits GridColumn
    End Class

End Namespace

Namespace DevExpress.XtraGrid.Views.Base

    Public Enum ScrollVisibility
        Never = 0
        Always = 1
        Auto = 2
    End Enum

    Public Enum ShowFilterPanelMode
        [Default] = 0
        Never = 2
    End Enum

    Partial Public Class ColumnViewOptionsBehavior
        Private _editable As Boolean = True
        ''' <summary>Set while the grid shows its rows (a part's Amend), the grid takes it at once.</summary>
        Public Property Editable As Boolean
            Get
                Return _editable
            End Get
            Set(value As Boolean)
                _editable = value
                RaiseEvent EditableChanged()
            End Set
        End Property
        Friend Event EditableChanged()
        Public Property [ReadOnly] As Boolean
        Public Property AutoPopulateColumns As Boolean = True
        Public Property AllowAddRows As DefaultBoolean = DefaultBoolean.Default
        Public Property AllowDeleteRows As DefaultBoolean = DefaultBoolean.Default
        Public Property ScrollVisibility As ScrollVisibility = ScrollVisibility.Auto
        Public Property AllowFixedGroups As DefaultBoolean
        Public Property AutoExpandAllGroups As Boolean
        Public Property EditingMode As Grid.GridEditingMode
    End Class

    Partial Public Class ColumnViewOptionsSelection
        Public Property MultiSelect As Boolean
        Public Property MultiSelectMode As Grid.GridMultiSelectMode
        Public Property EnableAppearanceFocusedRow As Boolean = True
        Public Property ShowCheckBoxSelectorInColumnHeader As DefaultBoolean
        Public Property ShowCheckBoxSelectorInGroupRow As DefaultBoolean
        Public Property CheckBoxSelectorColumnWidth As Integer
        Public Property ShowCheckBoxSelectorChangesSelectionNavigation As Boolean
    End Class

    Partial Public Class ColumnViewOptionsFind
        Public Property AlwaysVisible As Boolean
        Public Property AllowFindPanel As Boolean = True
        Public Property ClearFindOnClose As Boolean = True
        Public Property FindMode As XtraEditors.FindMode
        Public Property Behavior As Integer
        Public Property Condition As Integer
    End Class

    Partial Public Class ColumnViewOptionsView
        Public Property ShowFilterPanelMode As ShowFilterPanelMode
        Public Property AnimationType As Integer
    End Class

    Partial Public Class ColumnViewOptionsFilter
        Public Property AllowFilterEditor As Boolean = True
    End Class

    Partial Public Class ColumnViewOptionsMenu
        Public Property EnableColumnMenu As Boolean = True
        Public Property EnableFooterMenu As Boolean = True
        Public Property ShowGroupSortSummaryItems As Boolean = True
        Public Property ShowGroupSummaryEditorItem As Boolean
    End Class

    Partial Public Class ViewPrintOptionsBase
        Public Property UsePrintStyles As Boolean = True
        Public Property PrintCardCaption As Boolean = True
    End Class

    Partial Public Class ViewAppearances
        Private ReadOnly _items As New Dictionary(Of String, AppearanceObject)
        Private Function Get_(name As String) As AppearanceObject
            Dim a As AppearanceObject = Nothing
            If Not _items.TryGetValue(name, a) Then a = New AppearanceObject With {.Name = name} : _items(name) = a
            Return a
        End Function
        Public ReadOnly Property Row As AppearanceObject
            Get
                Return Get_("Row")
            End Get
        End Property
        Public ReadOnly Property HeaderPanel As AppearanceObject
            Get
                Return Get_("HeaderPanel")
            End Get
        End Property
        Public ReadOnly Property FocusedRow As AppearanceObject
            Get
                Return Get_("FocusedRow")
            End Get
        End Property
        Public ReadOnly Property Empty As AppearanceObject
            Get
                Return Get_("Empty")
            End Get
        End Property
        Public ReadOnly Property FieldValue As AppearanceObject
            Get
                Return Get_("FieldValue")
            End Get
        End Property
        Public ReadOnly Property FieldCaption As AppearanceObject
            Get
                Return Get_("FieldCaption")
            End Get
        End Property
        Public ReadOnly Property Card As AppearanceObject
            Get
                Return Get_("Card")
            End Get
        End Property
    End Class

    ''' <summary>Base of all views: layout save/restore, update batching, print, events shared by views.</summary>
    Partial Public Class BaseView
        Inherits Component
        Implements ISupportInitialize
        Private _updateLevel As Integer

        Public Property Name As String = String.Empty
        Public Property GridControl As GridControl
        Public Property BorderStyle As XtraEditors.Controls.BorderStyles
        Public Property Tag As Object
        Public ReadOnly Property OptionsLayout As New OptionsLayoutGrid
        Public ReadOnly Property Appearance As New ViewAppearances

        Public Event Click As EventHandler
        Public Event DoubleClick As EventHandler
        Public Event KeyDown As KeyEventHandler
        Public Event MouseDown As MouseEventHandler
        Public Event MouseUp As MouseEventHandler
        Public Event Layout As EventHandler

        Public ReadOnly Property IsUpdating As Boolean
            Get
                Return _updateLevel > 0
            End Get
        End Property

        Public Overridable ReadOnly Property DataSource As Object
            Get
                Return GridControl?.DataSource
            End Get
        End Property

        Public Overridable ReadOnly Property RowCount As Integer
            Get
                Return 0
            End Get
        End Property

        Public Overridable Function GetRow(rowHandle As Integer) As Object
            Return Nothing
        End Function

        ''' <summary>Redraws the view over the current rows of its grid.</summary>
        Public Sub LayoutChanged()
            If _updateLevel = 0 Then RefreshData()
        End Sub

        Public Overridable Sub RefreshData()
        End Sub

        Friend Overridable Sub OnDataSourceChanged()
            RefreshData()
        End Sub

        Public Sub BeginUpdate()
            _updateLevel += 1
        End Sub

        Public Sub EndUpdate()
            If _updateLevel > 0 Then _updateLevel -= 1
            If _updateLevel = 0 Then RefreshData()
        End Sub

        Public Sub CancelUpdate()
            If _updateLevel > 0 Then _updateLevel -= 1
        End Sub

        Public Sub BeginDataUpdate()
            BeginUpdate()
        End Sub

        Public Sub EndDataUpdate()
            EndUpdate()
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
            _updateLevel += 1
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            If _updateLevel > 0 Then _updateLevel -= 1
        End Sub

        Public Sub Invalidate()
            GridControl?.Table.Invalidate()
        End Sub

        Public Sub Focus()
            GridControl?.Focus()
        End Sub

        Protected Overridable Sub PopulateColumnsCore()
        End Sub

        ' ---- layout ----
        ''' <summary>The layout (columns' order, width, visibility, caption, grouping, sorting, filter) as XML.</summary>
        Public Overridable Function GetLayoutXml() As XElement
            Return New XElement("XtraSerializer", New XAttribute("version", "1.0"), New XAttribute("application", "View"), New XAttribute("name", Name))
        End Function

        Public Overridable Sub ApplyLayoutXml(root As XElement)
        End Sub

        Public Sub SaveLayoutToXml(path As String)
            GetLayoutXml().Save(path)
        End Sub
        ''' <summary>
        ''' The options argument is ignored here, and the whole layout is always written. In
        ''' DevExpress, the options choose which parts of the layout are saved.
        ''' </summary>
        Public Sub SaveLayoutToXml(path As String, options As OptionsLayoutBase)
            SaveLayoutToXml(path)
        End Sub
        Public Sub SaveLayoutToStream(stream As Stream)
            GetLayoutXml().Save(stream)
        End Sub
        Public Sub SaveLayoutToStream(stream As Stream, options As OptionsLayoutBase)
            SaveLayoutToStream(stream)
        End Sub
        ''' <summary>Keeps the layout under HKCU\&lt;path&gt; as one XML string value.</summary>
        Public Sub SaveLayoutToRegistry(path As String)
            Using k = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(path)
                k.SetValue("Layout", GetLayoutXml().ToString())
            End Using
        End Sub
        Public Sub SaveLayoutToRegistry(path As String, options As OptionsLayoutBase)
            SaveLayoutToRegistry(path)
        End Sub
        Public Sub RestoreLayoutFromXml(path As String)
            ApplyLayoutXml(XElement.Load(path))
        End Sub
        ''' <summary>
        ''' As when saving, the options are ignored here, and every stored setting is applied. In
        ''' DevExpress, the options limit which parts of the layout are restored.
        ''' </summary>
        Public Sub RestoreLayoutFromXml(path As String, options As OptionsLayoutBase)
            RestoreLayoutFromXml(path)
        End Sub
        Public Sub RestoreLayoutFromStream(stream As Stream)
            ApplyLayoutXml(XElement.Load(stream))
        End Sub
        Public Sub RestoreLayoutFromStream(stream As Stream, options As OptionsLayoutBase)
            RestoreLayoutFromStream(stream)
        End Sub
        Public Sub RestoreLayoutFromRegistry(path As String)
            Using k = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(path)
                Dim s = TryCast(k?.GetValue("Layout"), String)
                If Not String.IsNullOrEmpty(s) Then ApplyLayoutXml(XElement.Parse(s))
            End Using
        End Sub
        Public Sub RestoreLayoutFromRegistry(path As String, options As OptionsLayoutBase)
            RestoreLayoutFromRegistry(path)
        End Sub

        ' ---- printing / export ----
        Public Overridable Function GetTextLines(separator As String) As List(Of String)
            Return New List(Of String)
        End Function

        Public Sub ShowPrintPreview()
            Dim link As New XtraPrinting.PrintableComponentLink With {.Component = GridControl}
            link.ShowPreviewDialog()
        End Sub

        Public Sub Print()
            Dim link As New XtraPrinting.PrintableComponentLink With {.Component = GridControl}
            link.Print()
        End Sub

        Public Sub PrintDialog()
            Dim link As New XtraPrinting.PrintableComponentLink With {.Component = GridControl}
            link.PrintDlg()
        End Sub

        ' ---- raised by the grid ----
        Friend Sub RaiseClick(e As EventArgs)
            RaiseEvent Click(Me, e)
        End Sub
        Friend Sub RaiseDoubleClick(e As EventArgs)
            RaiseEvent DoubleClick(Me, e)
        End Sub
        Friend Sub RaiseKeyDown(e As KeyEventArgs)
            RaiseEvent KeyDown(Me, e)
        End Sub
        Friend Sub RaiseMouseDown(e As MouseEventArgs)
            RaiseEvent MouseDown(Me, e)
        End Sub
        Friend Sub RaiseMouseUp(e As MouseEventArgs)
            RaiseEvent MouseUp(Me, e)
        End Sub
        Friend Overridable Sub OnTableSelectionChanged()
        End Sub
        Friend Overridable Sub OnTableCurrentChanged()
        End Sub
        Friend Overridable Sub OnTableCellValueChanged(row As Integer, col As Integer)
        End Sub
        Friend Overridable Sub OnTableCellFormatting(e As DataGridViewCellFormattingEventArgs)
        End Sub
        Friend Overridable Sub OnTableColumnMoved(col As DataGridViewColumn)
        End Sub
        Friend Overridable Sub OnTableColumnWidth(col As DataGridViewColumn)
        End Sub
        Friend Overridable Sub ShowContextMenu(pt As Point)
        End Sub
    End Class

    Partial Public Class FocusedRowChangedEventArgs
        Inherits EventArgs
        Public Sub New(prevFocusedRowHandle As Integer, focusedRowHandle As Integer)
            Me.PrevFocusedRowHandle = prevFocusedRowHandle
            Me.FocusedRowHandle = focusedRowHandle
        End Sub
        Public ReadOnly Property PrevFocusedRowHandle As Integer
        Public ReadOnly Property FocusedRowHandle As Integer
    End Class

    Public Delegate Sub FocusedRowChangedEventHandler(sender As Object, e As FocusedRowChangedEventArgs)

    Partial Public Class FocusedColumnChangedEventArgs
        Inherits EventArgs
        Public Sub New(prev As GridColumn, focused As GridColumn)
            PrevFocusedColumn = prev
            FocusedColumn = focused
        End Sub
        Public ReadOnly Property PrevFocusedColumn As GridColumn
        Public ReadOnly Property FocusedColumn As GridColumn
    End Class

    Public Delegate Sub FocusedColumnChangedEventHandler(sender As Object, e As FocusedColumnChangedEventArgs)

    Partial Public Class CellValueChangedEventArgs
        Inherits EventArgs
        Public Sub New(rowHandle As Integer, column As GridColumn, value As Object)
            Me.RowHandle = rowHandle
            Me.Column = column
            Me.Value = value
        End Sub
        Public ReadOnly Property RowHandle As Integer
        Public ReadOnly Property Column As GridColumn
        Public ReadOnly Property Value As Object
    End Class

    Public Delegate Sub CellValueChangedEventHandler(sender As Object, e As CellValueChangedEventArgs)

    ''' <summary>Arguments of custom-draw events: the row, its appearance and the drawing surface.</summary>
    Partial Public Class RowObjectCustomDrawEventArgs
        Inherits EventArgs
        Public Sub New(cache As Utils.Drawing.GraphicsCache, rowHandle As Integer, appearance As AppearanceObject, info As Object)
            Me.Cache = cache : Me.RowHandle = rowHandle : Me.Appearance = appearance : Me.Info = info
        End Sub
        Public ReadOnly Property Cache As Utils.Drawing.GraphicsCache
        Public ReadOnly Property Graphics As Graphics
            Get
                Return Cache?.Graphics
            End Get
        End Property
        Public ReadOnly Property RowHandle As Integer
        Public ReadOnly Property Appearance As AppearanceObject
        Public ReadOnly Property Info As Object
        Public Property Handled As Boolean
        Public Property Bounds As Rectangle
    End Class

    Public Delegate Sub RowObjectCustomDrawEventHandler(sender As Object, e As RowObjectCustomDrawEventArgs)

    Partial Public Class CustomRowCellEditEventArgs
        Inherits EventArgs
        Public Sub New(rowHandle As Integer, column As GridColumn, item As RepositoryItem)
            Me.RowHandle = rowHandle : Me.Column = column : RepositoryItem = item
        End Sub
        Public ReadOnly Property RowHandle As Integer
        Public ReadOnly Property Column As GridColumn
        Public Property RepositoryItem As RepositoryItem
    End Class

    Public Delegate Sub CustomRowCellEditEventHandler(sender As Object, e As CustomRowCellEditEventArgs)

    Partial Public Class BaseHitInfoStandIn
        Public Property HitPoint As Point
        Public Property RowHandle As Integer = Integer.MinValue
        Public Property Column As GridColumn
        Public Property View As BaseView
        Public Overridable ReadOnly Property IsValid As Boolean
            Get
                Return True
            End Get
        End Property
    End Class

    ''' <summary>A column-based view over the grid's rows: columns, focused/selected rows, cell values, find panel.</summary>
    Partial Public Class ColumnView
        Inherits BaseView
        Private _rows As IList = New List(Of Object)
        Private _focusedRowHandle As Integer = Global.DevExpress.XtraGrid.GridControl.InvalidRowHandle
        Private _focusedColumn As GridColumn
        Private _findText As String = String.Empty
        Private ReadOnly _selected As New List(Of Integer)
        Private _syncing As Boolean

        Public Sub New()
            Columns = CreateColumnCollection()
            AddHandler OptionsBehavior.EditableChanged, AddressOf RefreshData
        End Sub

        Protected Overridable Function CreateColumnCollection() As GridColumnCollection
            Return New GridColumnCollection(Me)
        End Function

        Public ReadOnly Property Columns As GridColumnCollection
        Public ReadOnly Property OptionsBehavior As New ColumnViewOptionsBehavior
        Public ReadOnly Property OptionsSelection As New ColumnViewOptionsSelection
        Public ReadOnly Property OptionsFind As New ColumnViewOptionsFind
        Public ReadOnly Property OptionsFilter As New ColumnViewOptionsFilter
        Public ReadOnly Property OptionsMenu As New ColumnViewOptionsMenu
        Public ReadOnly Property OptionsPrint As New ViewPrintOptionsBase
        Public Property ActiveFilterString As String = String.Empty
        Public Property Images As Object

        Public Event FocusedRowChanged As FocusedRowChangedEventHandler
        Public Event FocusedColumnChanged As FocusedColumnChangedEventHandler
        Public Event SelectionChanged As Data.SelectionChangedEventHandler
        Public Event CellValueChanged As CellValueChangedEventHandler
        Public Event CellValueChanging As CellValueChangedEventHandler
        Public Event ShowingEditor As CancelEventHandler
        Public Event CustomRowCellEditForEditing As CustomRowCellEditEventHandler
        Public Event ColumnWidthChanged As EventHandler

        Public Overridable ReadOnly Property Editable As Boolean
            Get
                Return OptionsBehavior.Editable AndAlso Not OptionsBehavior.ReadOnly
            End Get
        End Property

        Friend ReadOnly Property MultiSelectEnabled As Boolean
            Get
                Return OptionsSelection.MultiSelect
            End Get
        End Property

        Friend Overridable ReadOnly Property ShowColumnHeadersCore As Boolean
            Get
                Return True
            End Get
        End Property

        ''' <summary>The rows of the data source (DataTable/DataView rows as DataRowView).</summary>
        Friend Shared Function ListOf(ds As Object, member As String) As IList
            If ds Is Nothing Then Return New List(Of Object)
            If TypeOf ds Is DataSet Then
                Dim set_ = CType(ds, DataSet)
                If set_.Tables.Count = 0 Then Return New List(Of Object)
                ds = If(Not String.IsNullOrEmpty(member) AndAlso set_.Tables.Contains(member), set_.Tables(member), set_.Tables(0))
            End If
            If TypeOf ds Is DataTable Then Return CType(ds, DataTable).DefaultView
            If TypeOf ds Is IListSource Then Return CType(ds, IListSource).GetList()
            If TypeOf ds Is IList Then Return CType(ds, IList)
            If TypeOf ds Is IEnumerable AndAlso Not TypeOf ds Is String Then Return CType(ds, IEnumerable).Cast(Of Object)().ToList()
            Return New List(Of Object) From {ds}
        End Function

        Friend ReadOnly Property Rows As IList
            Get
                Return _rows
            End Get
        End Property

        ''' <summary>The rows after the find-panel text filter.</summary>
        Private Function ShownRows() As IList
            Dim all = ListOf(DataSource, GridControl?.DataMember)
            If String.IsNullOrEmpty(_findText) Then Return all
            Dim shown As New List(Of Object)
            For Each r In all
                If Columns.Any(Function(c) GetCellValue(r, c.FieldName) IsNot Nothing AndAlso Convert.ToString(GetCellValue(r, c.FieldName)).IndexOf(_findText, StringComparison.OrdinalIgnoreCase) >= 0) Then shown.Add(r)
            Next
            Return shown
        End Function

        Public Overrides Sub RefreshData()
            If GridControl Is Nothing OrElse IsUpdating Then Return
            If GridControl.MainView IsNot Me Then Return
            ' Rows come in data-source order and are narrowed only by the find text.
            ' ActiveFilterString and the columns' GroupIndex, SortOrder and SortIndex are stored
            ' and saved to the layout but never applied. DevExpress filters, groups and sorts the
            ' view's rows by them.
            _rows = ShownRows()
            If Columns.Count = 0 AndAlso OptionsBehavior.AutoPopulateColumns Then PopulateColumnsCore()
            Dim shown = Columns.Where(Function(c) c.Visible).OrderBy(Function(c) If(c.Fixed = FixedStyle.Left, 0, If(c.Fixed = FixedStyle.Right, 2, 1))).ThenBy(Function(c) c.VisibleIndex).ToList()
            GridControl.Bind(_rows, shown, Me)
            If _focusedRowHandle >= _rows.Count Then _focusedRowHandle = _rows.Count - 1
            If _focusedRowHandle < 0 AndAlso _rows.Count > 0 Then _focusedRowHandle = 0
            SyncTableToFocus()
        End Sub

        Protected Overrides Sub PopulateColumnsCore()
            Dim props As PropertyDescriptorCollection = Nothing
            Dim list = ListOf(DataSource, GridControl?.DataMember)
            If TypeOf list Is ITypedList Then
                props = CType(list, ITypedList).GetItemProperties(Nothing)
            ElseIf list.Count > 0 Then
                props = TypeDescriptor.GetProperties(list(0))
            Else
                Dim t = list.GetType()
                If t.IsGenericType Then props = TypeDescriptor.GetProperties(t.GetGenericArguments()(0))
            End If
            If props Is Nothing Then Return
            BeginUpdate()
            Try
                For Each p As PropertyDescriptor In props
                    If Not p.IsBrowsable Then Continue For
                    If Columns.ColumnByFieldName(p.Name) IsNot Nothing Then Continue For
                    Dim c = CreateColumn()
                    c.FieldName = p.Name
                    c.Name = "col" & p.Name
                    c.ColumnType = p.PropertyType
                    Columns.Add(c)
                Next
            Finally
                CancelUpdate()
            End Try
        End Sub

        Public Overridable Function CreateColumn() As GridColumn
            Return New GridColumn
        End Function

        Public Overrides ReadOnly Property RowCount As Integer
            Get
                Return _rows.Count
            End Get
        End Property

        Public ReadOnly Property DataRowCount As Integer
            Get
                Return _rows.Count
            End Get
        End Property

        Public Overrides Function GetRow(rowHandle As Integer) As Object
            If rowHandle < 0 OrElse rowHandle >= _rows.Count Then Return Nothing
            Return _rows(rowHandle)
        End Function

        Public Function GetDataRow(rowHandle As Integer) As DataRow
            Dim r = GetRow(rowHandle)
            If TypeOf r Is DataRowView Then Return CType(r, DataRowView).Row
            Return TryCast(r, DataRow)
        End Function

        Public Function GetFocusedRow() As Object
            Return GetRow(_focusedRowHandle)
        End Function

        Public Function IsValidRowHandle(rowHandle As Integer) As Boolean
            Return rowHandle >= 0 AndAlso rowHandle < _rows.Count
        End Function

        Friend Shared Function GetCellValue(row As Object, fieldName As String) As Object
            If row Is Nothing OrElse String.IsNullOrEmpty(fieldName) Then Return Nothing
            If TypeOf row Is DataRowView Then row = CType(row, DataRowView).Row
            If TypeOf row Is DataRow Then
                Dim dr = CType(row, DataRow)
                Return If(dr.Table.Columns.Contains(fieldName), dr(fieldName), Nothing)
            End If
            Dim p = TypeDescriptor.GetProperties(row).Find(fieldName, True)
            Return If(p Is Nothing, Nothing, p.GetValue(row))
        End Function

        Public Function GetRowCellValue(rowHandle As Integer, column As GridColumn) As Object
            If column Is Nothing Then Return Nothing
            Return GetCellValue(GetRow(rowHandle), column.FieldName)
        End Function

        Public Function GetRowCellValue(rowHandle As Integer, fieldName As String) As Object
            Return GetCellValue(GetRow(rowHandle), fieldName)
        End Function

        Public Function GetRowCellDisplayText(rowHandle As Integer, column As GridColumn) As String
            Dim v = GetRowCellValue(rowHandle, column)
            Return If(column.ColumnEdit IsNot Nothing, column.ColumnEdit.FormatValue(v), column.DisplayFormat.GetDisplayText(v))
        End Function

        Public Function GetRowCellDisplayText(rowHandle As Integer, fieldName As String) As String
            Dim c = Columns.ColumnByFieldName(fieldName)
            Return If(c Is Nothing, Convert.ToString(GetRowCellValue(rowHandle, fieldName)), GetRowCellDisplayText(rowHandle, c))
        End Function

        Public Sub SetRowCellValue(rowHandle As Integer, column As GridColumn, value As Object)
            If column IsNot Nothing Then SetRowCellValue(rowHandle, column.FieldName, value)
        End Sub

        Public Sub SetRowCellValue(rowHandle As Integer, fieldName As String, value As Object)
            Dim row = GetRow(rowHandle)
            If row Is Nothing Then Return
            If TypeOf row Is DataRowView Then row = CType(row, DataRowView).Row
            If TypeOf row Is DataRow Then
                CType(row, DataRow)(fieldName) = If(value, DBNull.Value)
            Else
                Dim p = TypeDescriptor.GetProperties(row).Find(fieldName, True)
                If p IsNot Nothing AndAlso Not p.IsReadOnly Then p.SetValue(row, value)
            End If
            RaiseEvent CellValueChanged(Me, New CellValueChangedEventArgs(rowHandle, Columns.ColumnByFieldName(fieldName), value))
            GridControl?.Table.Invalidate()
        End Sub

        Public Property FocusedValue As Object
            Get
                Return GetRowCellValue(_focusedRowHandle, _focusedColumn)
            End Get
            Set(value As Object)
                SetRowCellValue(_focusedRowHandle, _focusedColumn, value)
            End Set
        End Property

        Public Property FocusedRowHandle As Integer
            Get
                Return _focusedRowHandle
            End Get
            Set(value As Integer)
                If value = _focusedRowHandle Then Return
                Dim prev = _focusedRowHandle
                _focusedRowHandle = value
                SyncTableToFocus()
                RaiseEvent FocusedRowChanged(Me, New FocusedRowChangedEventArgs(prev, value))
            End Set
        End Property

        Public Property FocusedColumn As GridColumn
            Get
                Return _focusedColumn
            End Get
            Set(value As GridColumn)
                Dim prev = _focusedColumn
                _focusedColumn = value
                If prev IsNot value Then RaiseEvent FocusedColumnChanged(Me, New FocusedColumnChangedEventArgs(prev, value))
            End Set
        End Property

        ''' <summary>Handles of the selected rows; with single selection, the focused row.</summary>
        Public Function GetSelectedRows() As Integer()
            If Not OptionsSelection.MultiSelect Then
                Return If(IsValidRowHandle(_focusedRowHandle), {_focusedRowHandle}, New Integer() {})
            End If
            Return _selected.Where(Function(h) IsValidRowHandle(h)).OrderBy(Function(h) h).ToArray()
        End Function

        Public Function IsRowSelected(rowHandle As Integer) As Boolean
            Return GetSelectedRows().Contains(rowHandle)
        End Function

        Public Sub SelectRow(rowHandle As Integer)
            If Not IsValidRowHandle(rowHandle) Then Return
            If Not OptionsSelection.MultiSelect Then FocusedRowHandle = rowHandle : Return
            If Not _selected.Contains(rowHandle) Then _selected.Add(rowHandle)
            SyncTableSelection()
            RaiseEvent SelectionChanged(Me, New Data.SelectionChangedEventArgs(CollectionChangeAction.Add, rowHandle))
        End Sub

        Public Sub SelectRange(startRowHandle As Integer, endRowHandle As Integer)
            For h = Math.Min(startRowHandle, endRowHandle) To Math.Max(startRowHandle, endRowHandle)
                If IsValidRowHandle(h) AndAlso Not _selected.Contains(h) Then _selected.Add(h)
            Next
            SyncTableSelection()
            RaiseEvent SelectionChanged(Me, New Data.SelectionChangedEventArgs)
        End Sub

        Public Sub SelectAll()
            SelectRange(0, RowCount - 1)
        End Sub

        Public Sub ClearSelection()
            _selected.Clear()
            SyncTableSelection()
            RaiseEvent SelectionChanged(Me, New Data.SelectionChangedEventArgs)
        End Sub

        Public Sub MoveFirst()
            If RowCount > 0 Then FocusedRowHandle = 0
        End Sub
        Public Sub MoveNext()
            If _focusedRowHandle < RowCount - 1 Then FocusedRowHandle = _focusedRowHandle + 1
        End Sub

        Public Function FindRow(row As Object) As Integer
            Return _rows.IndexOf(row)
        End Function

        Public Sub DeleteRow(rowHandle As Integer)
            Dim r = GetRow(rowHandle)
            If r Is Nothing Then Return
            If TypeOf r Is DataRowView Then
                CType(r, DataRowView).Delete()
            Else
                Dim l = ListOf(DataSource, GridControl?.DataMember)
                If Not l.IsReadOnly AndAlso Not l.IsFixedSize Then l.Remove(r)
            End If
            RefreshData()
        End Sub

        Public Sub AddNewRow()
            Dim l = ListOf(DataSource, GridControl?.DataMember)
            If TypeOf l Is IBindingList AndAlso CType(l, IBindingList).AllowNew Then
                CType(l, IBindingList).AddNew()
                RefreshData()
                FocusedRowHandle = RowCount - 1
            End If
        End Sub

        Public Sub ClearColumnsFilter()
            ActiveFilterString = String.Empty
            For Each c In Columns
                c.FilterInfo = Nothing
            Next
            RefreshData()
        End Sub

        Public Sub BestFitColumns()
            For Each c In Columns
                c.BestFit()
            Next
        End Sub

        ' ---- find panel ----
        Public Property FindFilterText As String
            Get
                Return _findText
            End Get
            Set(value As String)
                _findText = If(value, String.Empty)
                RefreshData()
            End Set
        End Property

        Private _findVisible As Boolean
        Public ReadOnly Property IsFindPanelVisible As Boolean
            Get
                Return _findVisible OrElse OptionsFind.AlwaysVisible
            End Get
        End Property

        Public Sub ShowFindPanel()
            _findVisible = True
            ShowFindBox()
        End Sub

        Public Sub HideFindPanel()
            _findVisible = False
            If OptionsFind.ClearFindOnClose Then FindFilterText = ""
            If _findBox IsNot Nothing Then _findBox.Visible = False
        End Sub

        Private _findBox As TextBox
        Private Sub ShowFindBox()
            If GridControl Is Nothing Then Return
            If _findBox Is Nothing Then
                _findBox = New TextBox With {.Dock = DockStyle.Top}
                AddHandler _findBox.TextChanged, Sub() FindFilterText = _findBox.Text
                GridControl.Controls.Add(_findBox)
                _findBox.BringToFront()
                GridControl.Table.BringToFront()
            End If
            _findBox.Visible = True
        End Sub

        ' ---- selection sync with the table ----
        Private Sub SyncTableToFocus()
            If GridControl Is Nothing OrElse _syncing Then Return
            Dim t = GridControl.Table
            If _focusedRowHandle < 0 OrElse _focusedRowHandle >= t.Rows.Count OrElse t.Columns.Count = 0 Then Return
            _syncing = True
            Try
                Dim col = t.Columns.Cast(Of DataGridViewColumn).FirstOrDefault(Function(c) c.Visible)
                If col IsNot Nothing Then t.CurrentCell = t.Rows(_focusedRowHandle).Cells(col.Index)
            Catch ex As InvalidOperationException
            Finally
                _syncing = False
            End Try
        End Sub

        Private Sub SyncTableSelection()
            If GridControl Is Nothing OrElse _syncing Then Return
            _syncing = True
            Try
                Dim t = GridControl.Table
                For Each r As DataGridViewRow In t.Rows
                    r.Selected = _selected.Contains(r.Index)
                Next
            Finally
                _syncing = False
            End Try
        End Sub

        Friend Overrides Sub OnTableSelectionChanged()
            If _syncing OrElse Not OptionsSelection.MultiSelect Then Return
            _selected.Clear()
            For Each r As DataGridViewRow In GridControl.Table.SelectedRows
                _selected.Add(r.Index)
            Next
            RaiseEvent SelectionChanged(Me, New Data.SelectionChangedEventArgs)
        End Sub

        Friend Overrides Sub OnTableCurrentChanged()
            If _syncing Then Return
            Dim t = GridControl.Table
            If t.CurrentCell Is Nothing Then Return
            _syncing = True
            Try
                FocusedColumn = TryCast(t.Columns(t.CurrentCell.ColumnIndex).Tag, GridColumn)
                FocusedRowHandle = t.CurrentCell.RowIndex
            Finally
                _syncing = False
            End Try
        End Sub

        Friend Overrides Sub OnTableCellValueChanged(row As Integer, col As Integer)
            If row < 0 OrElse col < 0 Then Return
            Dim c = TryCast(GridControl.Table.Columns(col).Tag, GridColumn)
            RaiseEvent CellValueChanged(Me, New CellValueChangedEventArgs(row, c, GetRowCellValue(row, c)))
        End Sub

        Friend Overrides Sub OnTableCellFormatting(e As DataGridViewCellFormattingEventArgs)
            If e.RowIndex < 0 OrElse e.ColumnIndex < 0 Then Return
            Dim c = TryCast(GridControl.Table.Columns(e.ColumnIndex).Tag, GridColumn)
            If c Is Nothing Then Return
            If TypeOf GridControl.Table.Columns(e.ColumnIndex) Is DataGridViewTextBoxColumn Then
                e.Value = GetRowCellDisplayText(e.RowIndex, c)
                e.FormattingApplied = True
            ElseIf TypeOf GridControl.Table.Columns(e.ColumnIndex) Is DataGridViewImageColumn Then
                e.Value = RepositoryItemPictureEdit.ToImage(e.Value)
                e.FormattingApplied = True
            End If
            Dim a As New AppearanceObject
            a.Assign(c.AppearanceCell)
            StyleRow(e.RowIndex, a)
            If a.Options.UseBackColor Then e.CellStyle.BackColor = a.BackColor
            If a.Options.UseForeColor Then e.CellStyle.ForeColor = a.ForeColor
            If a.Options.UseFont Then e.CellStyle.Font = a.Font
        End Sub

        ''' <summary>Lets a view's row-style event colour a row.</summary>
        Friend Overridable Sub StyleRow(rowHandle As Integer, appearance As AppearanceObject)
        End Sub

        Friend Overrides Sub OnTableColumnMoved(col As DataGridViewColumn)
            Dim c = TryCast(col.Tag, GridColumn)
            If c Is Nothing Then Return
            For Each dc As DataGridViewColumn In GridControl.Table.Columns
                Dim gc = TryCast(dc.Tag, GridColumn)
                If gc IsNot Nothing Then gc.VisibleIndexSilent = dc.DisplayIndex
            Next
        End Sub

        Friend Overrides Sub OnTableColumnWidth(col As DataGridViewColumn)
            Dim c = TryCast(col.Tag, GridColumn)
            If c Is Nothing Then Return
            c.Width = col.Width
            RaiseEvent ColumnWidthChanged(c, EventArgs.Empty)
        End Sub

        ' ---- layout ----
        Public Overrides Function GetLayoutXml() As XElement
            Dim root = MyBase.GetLayoutXml()
            Dim cols As New XElement("Columns")
            For Each c In Columns
                cols.Add(New XElement("Column",
                    New XAttribute("Name", If(c.Name, "")), New XAttribute("FieldName", c.FieldName), New XAttribute("Caption", c.Caption),
                    New XAttribute("Visible", c.Visible), New XAttribute("VisibleIndex", c.VisibleIndex), New XAttribute("Width", c.Width),
                    New XAttribute("Fixed", c.Fixed.ToString()), New XAttribute("GroupIndex", c.GroupIndex), New XAttribute("SortOrder", c.SortOrder.ToString()),
                    New XAttribute("SortIndex", c.SortIndex), New XAttribute("FormatType", c.DisplayFormat.FormatType.ToString()),
                    New XAttribute("FormatString", c.DisplayFormat.FormatString), New XAttribute("SummaryType", c.SummaryItem.SummaryType.ToString()),
                    New XAttribute("SummaryFormat", c.SummaryItem.DisplayFormat), New XAttribute("AllowEdit", c.OptionsColumn.AllowEdit),
                    New XAttribute("AllowMerge", c.OptionsColumn.AllowMerge.ToString()), New XAttribute("ColumnEdit", If(c.ColumnEdit?.Name, ""))))
            Next
            root.Add(cols)
            root.Add(New XElement("ActiveFilterString", ActiveFilterString))
            root.Add(New XElement("Options", New XAttribute("MultiSelect", OptionsSelection.MultiSelect), New XAttribute("Editable", OptionsBehavior.Editable)))
            Return root
        End Function

        Public Overrides Sub ApplyLayoutXml(root As XElement)
            If root Is Nothing Then Return
            BeginUpdate()
            Try
                Dim cols = root.Element("Columns")
                If cols IsNot Nothing Then
                    For Each x In cols.Elements("Column")
                        Dim fieldName = CStr(x.@FieldName)
                        Dim name = CStr(x.@Name)
                        Dim c = If(Columns.FirstOrDefault(Function(k) Not String.IsNullOrEmpty(name) AndAlso k.Name = name), Columns.ColumnByFieldName(fieldName))
                        If c Is Nothing Then
                            If Not OptionsLayout.Columns.AddNewColumns Then Continue For
                            c = CreateColumn()
                            c.FieldName = fieldName
                            c.Name = name
                            Columns.Add(c)
                        End If
                        c.Caption = CStr(x.@Caption)
                        c.Width = CInt(If(x.@Width, "0"))
                        c.VisibleIndex = CInt(If(x.@VisibleIndex, "-1"))
                        c.Visible = CBool(If(x.@Visible, "True"))
                        c.Fixed = ParseEnum(Of FixedStyle)(x.@Fixed)
                        c.GroupIndex = CInt(If(x.@GroupIndex, "-1"))
                        c.SortOrder = ParseEnum(Of Data.ColumnSortOrder)(x.@SortOrder)
                        c.DisplayFormat.FormatType = ParseEnum(Of FormatType)(x.@FormatType)
                        c.DisplayFormat.FormatString = If(x.@FormatString, "")
                        If x.@SummaryType IsNot Nothing Then c.SummaryItem.SummaryType = ParseEnum(Of Data.SummaryItemType)(x.@SummaryType)
                        c.SummaryItem.DisplayFormat = If(x.@SummaryFormat, "")
                        If x.@AllowEdit IsNot Nothing Then c.OptionsColumn.AllowEdit = CBool(x.@AllowEdit)
                        If x.@AllowMerge IsNot Nothing Then c.OptionsColumn.AllowMerge = ParseEnum(Of DefaultBoolean)(x.@AllowMerge)
                        If Not String.IsNullOrEmpty(x.@ColumnEdit) Then c.ColumnEditName = x.@ColumnEdit
                    Next
                End If
                ActiveFilterString = If(root.Element("ActiveFilterString")?.Value, "")
            Finally
                EndUpdate()
            End Try
        End Sub

        Friend Shared Function ParseEnum(Of T As Structure)(s As String) As T
            Dim v As T
            If s IsNot Nothing AndAlso [Enum].TryParse(s, v) Then Return v
            Return Nothing
        End Function

        Public Overrides Function GetTextLines(separator As String) As List(Of String)
            Dim cols = Columns.Where(Function(c) c.Visible).OrderBy(Function(c) c.VisibleIndex).ToList()
            Dim lines As New List(Of String) From {String.Join(separator, cols.Select(Function(c) c.GetCaption()))}
            For h = 0 To RowCount - 1
                Dim hh = h
                lines.Add(String.Join(separator, cols.Select(Function(c) GetRowCellDisplayText(hh, c))))
            Next
            Return lines
        End Function
    End Class

End Namespace

Namespace DevExpress.XtraGrid.Columns
    Partial Public Class GridColumn
        Friend WriteOnly Property VisibleIndexSilent As Integer
            Set(value As Integer)
                _visibleIndex = value
            End Set
        End Property
    End Class
End Namespace

Namespace DevExpress.XtraGrid
    Partial Public Class GridControl
        Public Const InvalidRowHandle As Integer = Integer.MinValue
    End Class
End Namespace

Namespace DevExpress.XtraGrid.Views.Base.ViewInfo
    ''' <summary>Where a point of a view is: row handle, column, view.</summary>
    Partial Public Class BaseHitInfo
        Inherits Global.DevExpress.XtraGrid.Views.Base.BaseHitInfoStandIn
    End Class
End Namespace
