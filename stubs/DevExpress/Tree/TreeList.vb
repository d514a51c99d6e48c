' Stand-in for DevExpress.XtraTreeList (TreeList, nodes, columns, menus, operations): a TreeList builds its nodes from
' its DataSource with KeyFieldName/ParentFieldName and shows them, indented and with check boxes, in a DataGridView.
Imports System.ComponentModel
Imports System.IO
Imports System.Windows.Forms
Imports DevExpress.XtraTreeList.Columns
Imports DevExpress.XtraTreeList.Nodes

Namespace DevExpress.XtraTreeList

    Public Enum ShowFilterPanelMode
        [Default] = 0
        Never = 2
    End Enum

    Public Enum FilterMode
        [Default] = 0
        Extended = 3
        Matches = 6
    End Enum

    Public Enum HitInfoType
        None = 0
        Cell = 1
        Column = 2
        Button = 3
        SelectImage = 5
        Empty = 6
        RowIndicator = 7
        NodeCheckBox = 8
    End Enum

    Partial Public Class TreeListOptionsView
        Private _showCheckBoxes As Boolean
        Public Property ShowCheckBoxes As Boolean
            Get
                Return _showCheckBoxes
            End Get
            Set(value As Boolean)
                _showCheckBoxes = value
                Changed?.Invoke()
            End Set
        End Property
        Public Property ShowIndicator As Boolean = True
        Public Property ShowHorzLines As Boolean = True
        ''' <summary>
        ''' ShowVertLines is stored but never read: the grid's cell borders follow ShowHorzLines
        ''' alone, so both line kinds show or hide together, unlike DevExpress, where this option
        ''' controls the vertical lines on their own.
        ''' </summary>
        Public Property ShowVertLines As Boolean = True
        Private _showColumns As Boolean = True
        Public Property ShowColumns As Boolean
            Get
                Return _showColumns
            End Get
            Set(value As Boolean)
                _showColumns = value
                Changed?.Invoke()
            End Set
        End Property
        ''' <summary>
        ''' AllowHtmlDrawHeaders is not read anywhere, so header captions are always shown as plain
        ''' text, whereas DevExpress renders HTML tags in the headers when it is true.
        ''' </summary>
        Public Property AllowHtmlDrawHeaders As Boolean
        ''' <summary>
        ''' ShowFilterPanelMode is stored but has no effect, because this stub has no filter panel;
        ''' in DevExpress it decides whether the filter panel is shown.
        ''' </summary>
        Public Property ShowFilterPanelMode As ShowFilterPanelMode
        Friend Changed As Action
        Public Sub Assign(source As TreeListOptionsView)
            For Each _p In GetType(TreeListOptionsView).GetProperties()
                _p.SetValue(Me, _p.GetValue(source))
            Next
        End Sub
    End Class

    Partial Public Class TreeListOptionsBehavior
        Private _editable As Boolean = True
        Public Property Editable As Boolean
            Get
                Return _editable
            End Get
            Set(value As Boolean)
                _editable = value
                Changed?.Invoke()
            End Set
        End Property
        Friend Changed As Action
        Public Property AutoPopulateColumns As Boolean = True
        Public Property PopulateServiceColumns As Boolean
        Public Property EnableFiltering As Boolean
        ''' <summary>
        ''' ReadOnly is not read: only Editable and the column options set the grid columns'
        ''' ReadOnly in RefreshView, so cells stay editable here, while DevExpress blocks all
        ''' editing when this is true.
        ''' </summary>
        Public Property [ReadOnly] As Boolean
    End Class

    Partial Public Class TreeListOptionsFind
        Private _alwaysVisible As Boolean
        Public Property AlwaysVisible As Boolean
            Get
                Return _alwaysVisible
            End Get
            Set(value As Boolean)
                _alwaysVisible = value
                Changed?.Invoke()
            End Set
        End Property
        Friend Changed As Action
        ''' <summary>
        ''' AllowFindPanel is not read: the find box is shown only while AlwaysVisible is true,
        ''' whereas DevExpress also lets the user open the find panel with Ctrl+F when this is true.
        ''' </summary>
        Public Property AllowFindPanel As Boolean = True
    End Class

    Partial Public Class TreeListOptionsFilter
        Public Property FilterMode As FilterMode
    End Class

    Partial Public Class TreeListOptionsMenu
        Public Property EnableFooterMenu As Boolean = True
        Public Property EnableColumnMenu As Boolean = True
    End Class

    Partial Public Class TreeListOptionsSelection
        ''' <summary>
        ''' MultiSelect is stored only, because the grid is built with MultiSelect = False and cell
        ''' selection, so one node at a time can be selected, unlike DevExpress, which selects
        ''' several nodes when this is true.
        ''' </summary>
        Public Property MultiSelect As Boolean
    End Class

    Partial Public Class TreeListOptionsLayout
        Public Property StoreAppearance As Boolean
        Public Property StoreAllOptions As Boolean
        Public Property AddNewColumns As Boolean = True
    End Class

    ''' <summary>What lies under a point of the tree list: node, column and the kind of place.</summary>
    Partial Public Class TreeListHitInfo
        Public Property Node As TreeListNode
        Public Property Column As TreeListColumn
        Public Property HitInfoType As HitInfoType
    End Class

    Partial Public Class NodeEventArgs
        Inherits EventArgs
        Public Sub New(node As TreeListNode)
            Me.Node = node
        End Sub
        Public ReadOnly Property Node As TreeListNode
    End Class
    Public Delegate Sub NodeEventHandler(sender As Object, e As NodeEventArgs)

    Partial Public Class FocusedNodeChangedEventArgs
        Inherits NodeEventArgs
        Public Sub New(oldNode As TreeListNode, node As TreeListNode)
            MyBase.New(node)
            Me.OldNode = oldNode
        End Sub
        Public ReadOnly Property OldNode As TreeListNode
    End Class
    Public Delegate Sub FocusedNodeChangedEventHandler(sender As Object, e As FocusedNodeChangedEventArgs)

    Partial Public Class CheckNodeEventArgs
        Inherits NodeEventArgs
        Public Sub New(node As TreeListNode, prevState As CheckState, state As CheckState)
            MyBase.New(node)
            Me.PrevState = prevState
            Me.State = state
        End Sub
        Public ReadOnly Property PrevState As CheckState
        Public Property State As CheckState
        Public Property CanCheck As Boolean = True
    End Class
    Public Delegate Sub CheckNodeEventHandler(sender As Object, e As CheckNodeEventArgs)

    Partial Public Class CellValueChangedEventArgs
        Inherits NodeEventArgs
        Public Sub New(node As TreeListNode, column As TreeListColumn, value As Object)
            MyBase.New(node)
            Me.Column = column
            Me.Value = value
        End Sub
        Public ReadOnly Property Column As TreeListColumn
        Public Property Value As Object
    End Class
    Public Delegate Sub CellValueChangedEventHandler(sender As Object, e As CellValueChangedEventArgs)

    Partial Public Class ValidateNodeEventArgs
        Inherits NodeEventArgs
        Public Sub New(node As TreeListNode)
            MyBase.New(node)
        End Sub
        Public Property Valid As Boolean = True
    End Class
    Public Delegate Sub ValidateNodeEventHandler(sender As Object, e As ValidateNodeEventArgs)

    Partial Public Class GetNodeDisplayValueEventArgs
        Inherits NodeEventArgs
        Public Sub New(node As TreeListNode, column As TreeListColumn, value As Object)
            MyBase.New(node)
            Me.Column = column
            Me.Value = value
        End Sub
        Public ReadOnly Property Column As TreeListColumn
        Public Property Value As Object
    End Class
    Public Delegate Sub GetNodeDisplayValueEventHandler(sender As Object, e As GetNodeDisplayValueEventArgs)

    ''' <summary>Per-cell style: the colours and font a handler sets on Appearance are applied to the cell.</summary>
    Partial Public Class GetCustomNodeCellStyleEventArgs
        Inherits NodeEventArgs
        Public Sub New(node As TreeListNode, column As TreeListColumn, appearance As DevExpress.Utils.AppearanceObject)
            MyBase.New(node)
            Me.Column = column
            Me.Appearance = appearance
        End Sub
        Public ReadOnly Property Column As TreeListColumn
        Public ReadOnly Property Appearance As DevExpress.Utils.AppearanceObject
    End Class
    Public Delegate Sub GetCustomNodeCellStyleEventHandler(sender As Object, e As GetCustomNodeCellStyleEventArgs)

    Partial Public Class CustomDrawNodeCellEventArgs
        Inherits NodeEventArgs
        Public Sub New(node As TreeListNode, column As TreeListColumn, graphics As Graphics, bounds As Rectangle, cellText As String)
            MyBase.New(node)
            Me.Column = column
            Me.Graphics = graphics
            Me.Bounds = bounds
            Me.CellText = cellText
        End Sub
        Public ReadOnly Property Column As TreeListColumn
        Public ReadOnly Property Graphics As Graphics
        Public ReadOnly Property Bounds As Rectangle
        Public Property CellText As String
        Public Property Handled As Boolean
        ''' <summary>The cell's editor view info: an error icon a handler sets on it is drawn in the cell.</summary>
        Public Property EditViewInfo As XtraEditors.ViewInfo.BaseEditViewInfo
    End Class
    Public Delegate Sub CustomDrawNodeCellEventHandler(sender As Object, e As CustomDrawNodeCellEventArgs)

    Partial Public Class PopupMenuShowingEventArgs
        Inherits EventArgs
        Public Sub New(menu As Menu.TreeListMenu, point As Point, hitInfo As TreeListHitInfo)
            Me.Menu = menu
            Me.Point = point
            Me.HitInfo = hitInfo
        End Sub
        Public Property Menu As Menu.TreeListMenu
        Public ReadOnly Property Point As Point
        Public ReadOnly Property HitInfo As TreeListHitInfo
        Public Property Allow As Boolean = True
    End Class
    Public Delegate Sub PopupMenuShowingEventHandler(sender As Object, e As PopupMenuShowingEventArgs)

    ''' <summary>
    ''' Tree list bound to a list or DataTable (or a BindingSource over one): each record becomes a node, and a record
    ''' whose ParentFieldName value equals another record's KeyFieldName value becomes that record's child. Records whose
    ''' parent is RootValue or not in the list are root nodes.
    ''' </summary>
    <DefaultEvent("FocusedNodeChanged")>
    Partial Public Class TreeList
        Inherits Control
        Implements ISupportInitialize, XtraPrinting.IPrintable

        Friend ReadOnly Grid As New DataGridView With {.Dock = DockStyle.Fill, .AllowUserToAddRows = False,
            .AllowUserToDeleteRows = False, .RowHeadersVisible = False, .SelectionMode = DataGridViewSelectionMode.CellSelect,
            .MultiSelect = False, .BackgroundColor = SystemColors.Window, .AllowUserToResizeRows = False,
            .EditMode = DataGridViewEditMode.EditOnKeystrokeOrF2}
        ''' <summary>The find panel (OptionsFind.AlwaysVisible): shows only nodes whose text, or a child's, contains its text.</summary>
        Friend ReadOnly FindBox As New TextBox With {.Dock = DockStyle.Top, .Visible = False}
        Private ReadOnly _checkColumn As New DataGridViewCheckBoxColumn With {.Name = "__check", .HeaderText = "", .Width = 24, .ThreeState = True}
        Private _dataSource As Object
        Private _records As IList
        Private _keyFieldName As String = "ID"
        Private _parentFieldName As String = "ParentID"
        Private _updates As Integer
        Private _filling As Boolean
        Private _endingEdit As Boolean
        Private _focusedNode As TreeListNode
        Private _borderStyle As XtraEditors.Controls.BorderStyles

        Public Sub New()
            Nodes = New TreeListNodes(Me, Nothing)
            OptionsView.Changed = AddressOf RefreshView
            OptionsBehavior.Changed = AddressOf RefreshView
            OptionsFind.Changed = AddressOf RefreshView
            Columns = New TreeListColumnCollection(Me)
            Controls.Add(Grid)
            Controls.Add(FindBox)
            AddHandler FindBox.TextChanged, Sub() RefreshView()
            AddHandler Grid.ColumnHeaderMouseClick, AddressOf Grid_ColumnHeaderMouseClick
            AddHandler Grid.CellContentClick, AddressOf Grid_CellContentClick
            AddHandler Grid.CellMouseDown, AddressOf Grid_CellMouseDown
            AddHandler Grid.CurrentCellChanged, AddressOf Grid_CurrentCellChanged
            AddHandler Grid.CellBeginEdit, AddressOf Grid_CellBeginEdit
            AddHandler Grid.CellEndEdit, AddressOf Grid_CellEndEdit
            AddHandler Grid.RowValidating, AddressOf Grid_RowValidating
            AddHandler Grid.CellFormatting, AddressOf Grid_CellFormatting
            AddHandler Grid.CellPainting, AddressOf Grid_CellPainting
            AddHandler Grid.ColumnWidthChanged, Sub(s, e) If Not _filling AndAlso TypeOf e.Column.Tag Is TreeListColumn Then CType(e.Column.Tag, TreeListColumn).WidthCore = e.Column.Width
            AddHandler Grid.KeyDown, Sub(s, e) OnKeyDown(e)
            AddHandler Grid.MouseDown, AddressOf Grid_MouseDown
            AddHandler Grid.MouseClick, Sub(s, e) OnMouseClick(ToMe(e))
            AddHandler Grid.MouseDoubleClick, Sub(s, e)
                                                  Dim _e = ToMe(e)
                                                  OnMouseDoubleClick(_e)
                                                  OnDoubleClick(New DevExpress.Utils.DXMouseEventArgs(_e.Button, _e.Clicks, _e.X, _e.Y, _e.Delta))
                                              End Sub
        End Sub

        Private Function ToMe(e As MouseEventArgs) As MouseEventArgs
            Return New MouseEventArgs(e.Button, e.Clicks, e.X + Grid.Left, e.Y + Grid.Top, e.Delta)
        End Function

#Region "Options and properties"
        Public ReadOnly Property Nodes As TreeListNodes
        Public ReadOnly Property Columns As TreeListColumnCollection
        Public ReadOnly Property OptionsView As New TreeListOptionsView
        Public ReadOnly Property OptionsBehavior As New TreeListOptionsBehavior
        Public ReadOnly Property OptionsFind As New TreeListOptionsFind
        Public ReadOnly Property OptionsFilter As New TreeListOptionsFilter
        Public ReadOnly Property OptionsMenu As New TreeListOptionsMenu
        Public ReadOnly Property OptionsSelection As New TreeListOptionsSelection
        Public ReadOnly Property OptionsLayout As New TreeListOptionsLayout
        ''' <summary>In-place editors the columns use (ColumnEdit).</summary>
        Public ReadOnly Property RepositoryItems As New XtraEditors.Repository.RepositoryItemCollection
        Public Property RootValue As Object
        Public Property BestFitVisibleOnly As Boolean
        Public Property DataMember As String = String.Empty

        Public Property BorderStyle As XtraEditors.Controls.BorderStyles
            Get
                Return _borderStyle
            End Get
            Set(value As XtraEditors.Controls.BorderStyles)
                _borderStyle = value
                ' Every value other than NoBorder gives the same FixedSingle grid border, whereas
                ' DevExpress draws the Flat, Simple, Style3D and other styles differently.
                Grid.BorderStyle = If(value = XtraEditors.Controls.BorderStyles.NoBorder, Windows.Forms.BorderStyle.None, Windows.Forms.BorderStyle.FixedSingle)
            End Set
        End Property

        Public Property KeyFieldName As String
            Get
                Return _keyFieldName
            End Get
            Set(value As String)
                _keyFieldName = If(value, String.Empty)
                RefreshDataSource()
            End Set
        End Property

        Public Property ParentFieldName As String
            Get
                Return _parentFieldName
            End Get
            Set(value As String)
                _parentFieldName = If(value, String.Empty)
                RefreshDataSource()
            End Set
        End Property

        ''' <summary>A list, DataTable, DataView or BindingSource; setting it rebuilds the nodes.</summary>
        Public Property DataSource As Object
            Get
                Return _dataSource
            End Get
            Set(value As Object)
                If TypeOf _dataSource Is IBindingList Then RemoveHandler CType(_dataSource, IBindingList).ListChanged, AddressOf Source_ListChanged
                _dataSource = value
                If TypeOf _dataSource Is IBindingList Then AddHandler CType(_dataSource, IBindingList).ListChanged, AddressOf Source_ListChanged
                RefreshDataSource()
            End Set
        End Property

        Private Sub Source_ListChanged(sender As Object, e As ListChangedEventArgs)
            If e.ListChangedType <> ListChangedType.ItemChanged Then RefreshDataSource() Else RefreshValues()
        End Sub

        ''' <summary>Number of nodes at all levels.</summary>
        Public ReadOnly Property AllNodesCount As Integer
            Get
                Dim _count As Integer
                NodesIterator.DoOperation(Sub(n) _count += 1)
                Return _count
            End Get
        End Property

        Public ReadOnly Property NodesIterator As New Operations.TreeListNodesIterator(Me)

        Public ReadOnly Property VisibleColumns As List(Of TreeListColumn)
            Get
                Return Columns.Where(Function(c) c.Visible).OrderBy(Function(c) c.VisibleIndex).ToList()
            End Get
        End Property

        Public Property FocusedNode As TreeListNode
            Get
                Return _focusedNode
            End Get
            Set(value As TreeListNode)
                If value Is _focusedNode Then Return
                Dim _old = _focusedNode
                _focusedNode = value
                If value IsNot Nothing Then
                    Dim _p = value.ParentNode
                    Dim _collapsed As Boolean
                    While _p IsNot Nothing
                        If Not _p.Expanded Then _p.ExpandedCore = True : _collapsed = True
                        _p = _p.ParentNode
                    End While
                    If _collapsed Then RefreshView()
                    Dim _row = RowOf(value)
                    If _row IsNot Nothing AndAlso (Grid.CurrentRow Is Nothing OrElse Grid.CurrentRow IsNot _row) Then
                        Dim _cell = _row.Cells.Cast(Of DataGridViewCell).FirstOrDefault(Function(c) c.Visible AndAlso c.OwningColumn IsNot _checkColumn)
                        If _cell IsNot Nothing Then
                            _filling = True
                            Grid.CurrentCell = _cell
                            _filling = False
                        End If
                    End If
                End If
                RaiseEvent FocusedNodeChanged(Me, New FocusedNodeChangedEventArgs(_old, value))
            End Set
        End Property

        Public Property FocusedColumn As TreeListColumn
            Get
                Return If(Grid.CurrentCell IsNot Nothing, TryCast(Grid.CurrentCell.OwningColumn.Tag, TreeListColumn), Nothing)
            End Get
            Set(value As TreeListColumn)
                If value Is Nothing OrElse Grid.CurrentRow Is Nothing Then Return
                Dim _col = Grid.Columns.Cast(Of DataGridViewColumn).FirstOrDefault(Function(c) c.Tag Is value)
                If _col IsNot Nothing Then Grid.CurrentCell = Grid.CurrentRow.Cells(_col.Index)
            End Set
        End Property

#End Region

#Region "Events"
        Public Event FocusedNodeChanged As FocusedNodeChangedEventHandler
        Public Event CellValueChanging As CellValueChangedEventHandler
        Public Event CellValueChanged As CellValueChangedEventHandler
        Public Event ValidateNode As ValidateNodeEventHandler
        Public Event ShowingEditor As CancelEventHandler
        Public Event PopupMenuShowing As PopupMenuShowingEventHandler
        Public Event GetNodeDisplayValue As GetNodeDisplayValueEventHandler
        Public Event NodeCellStyle As GetCustomNodeCellStyleEventHandler
        Public Event CustomDrawNodeCell As CustomDrawNodeCellEventHandler
        Public Event BeforeCheckNode As CheckNodeEventHandler
        Public Event AfterCheckNode As NodeEventHandler
        Public Event AfterExpand As NodeEventHandler
        Public Event AfterCollapse As NodeEventHandler
        ''' <summary>Raised when an edited value cannot be stored; ExceptionMode DisplayError (default) shows ErrorText.</summary>
        Public Event InvalidValueException As XtraEditors.Controls.InvalidValueExceptionEventHandler
#End Region

#Region "Data"
        Private Function RecordList() As IList
            If _dataSource Is Nothing Then Return Nothing
            Return TryCast(ListBindingHelper.GetList(_dataSource, DataMember), IList)
        End Function

        Private Function RecordProperties() As PropertyDescriptorCollection
            Dim _list = RecordList()
            If TypeOf _list Is ITypedList Then Return CType(_list, ITypedList).GetItemProperties(Nothing)
            If _list IsNot Nothing AndAlso _list.Count > 0 AndAlso _list(0) IsNot Nothing Then Return TypeDescriptor.GetProperties(_list(0))
            Dim _type = ListBindingHelper.GetListItemType(If(_list, _dataSource))
            Return If(_type Is Nothing, Nothing, TypeDescriptor.GetProperties(_type))
        End Function

        ''' <summary>Value of a field of a data record (DataRowView column or object property).</summary>
        Friend Function GetRecordValue(record As Object, fieldName As String) As Object
            If record Is Nothing OrElse String.IsNullOrEmpty(fieldName) Then Return Nothing
            If TypeOf record Is DataRowView Then
                Dim _row = CType(record, DataRowView)
                Return If(_row.Row.Table.Columns.Contains(fieldName), _row(fieldName), Nothing)
            End If
            Dim _p = TypeDescriptor.GetProperties(record).Find(fieldName, True)
            Return _p?.GetValue(record)
        End Function

        Friend Sub SetRecordValue(record As Object, fieldName As String, value As Object)
            If record Is Nothing OrElse String.IsNullOrEmpty(fieldName) Then Return
            If TypeOf record Is DataRowView Then
                Dim _row = CType(record, DataRowView)
                If Not _row.Row.Table.Columns.Contains(fieldName) Then Return
                _row.Row(fieldName) = If(value Is Nothing OrElse (TypeOf value Is String AndAlso value = "" AndAlso _row.Row.Table.Columns(fieldName).DataType IsNot GetType(String)), DBNull.Value, value)
                Return
            End If
            Dim _p = TypeDescriptor.GetProperties(record).Find(fieldName, True)
            If _p Is Nothing OrElse _p.IsReadOnly Then Return
            If value IsNot Nothing AndAlso Not _p.PropertyType.IsInstanceOfType(value) Then
                value = If(TypeOf value Is String AndAlso value = "" AndAlso _p.PropertyType IsNot GetType(String), Nothing,
                           Convert.ChangeType(value, If(Nullable.GetUnderlyingType(_p.PropertyType), _p.PropertyType)))
            End If
            _p.SetValue(record, value)
        End Sub

        ''' <summary>Builds the nodes again from the data source, keeping checked and expanded state by key.</summary>
        ''' <summary>True for a node whose data row was deleted (its values can't be read any more).</summary>
        Private Shared Function IsDeleted(pNode As TreeListNode) As Boolean
            Dim _v = TryCast(pNode.Record, DataRowView)
            Return _v IsNot Nothing AndAlso (_v.Row.RowState = DataRowState.Deleted OrElse _v.Row.RowState = DataRowState.Detached)
        End Function

        Public Sub RefreshDataSource()
            Dim _checked As New HashSet(Of String), _expanded As New HashSet(Of String)
            Dim _focusKey As String = Nothing
            NodesIterator.DoOperation(Sub(n)
                                          If IsDeleted(n) Then Return
                                          Dim _k = CStr(If(n.GetValue(KeyFieldName), "").ToString())
                                          If n.CheckState <> CheckState.Unchecked Then _checked.Add(_k)
                                          If n.Expanded Then _expanded.Add(_k)
                                      End Sub)
            If _focusedNode IsNot Nothing AndAlso Not IsDeleted(_focusedNode) Then _focusKey = If(_focusedNode.GetValue(KeyFieldName), "").ToString()
            Nodes.ClearCore()
            _records = RecordList()
            If _records IsNot Nothing Then
                PopulateColumnsIfEmpty()
                Dim _byKey As New Dictionary(Of String, TreeListNode)
                Dim _all As New List(Of TreeListNode)
                For i = 0 To _records.Count - 1
                    Dim _n As New TreeListNode(i, Me) With {.Record = _records(i)}
                    Dim _k = KeyText(_n.GetValue(KeyFieldName))
                    If _k IsNot Nothing AndAlso Not _byKey.ContainsKey(_k) Then _byKey.Add(_k, _n)
                    If _k IsNot Nothing AndAlso _checked.Contains(_k) Then _n.CheckStateCore = CheckState.Checked
                    If _k IsNot Nothing AndAlso _expanded.Contains(_k) Then _n.ExpandedCore = True
                    _all.Add(_n)
                Next
                Dim _root = KeyText(RootValue)
                For Each _n In _all
                    Dim _pk = KeyText(_n.GetValue(ParentFieldName))
                    Dim _parent As TreeListNode = Nothing
                    If _pk IsNot Nothing AndAlso _pk <> _root AndAlso _byKey.TryGetValue(_pk, _parent) AndAlso _parent IsNot _n AndAlso Not IsAncestor(_n, _parent) Then
                        _parent.Nodes.AddCore(_n)
                    Else
                        Nodes.AddCore(_n)
                    End If
                Next
            End If
            _focusedNode = Nothing
            RefreshView()
            Dim _focus As TreeListNode = If(_focusKey IsNot Nothing, FindNodeByKeyID(_focusKey), Nothing)
            If _focus Is Nothing AndAlso Nodes.Count > 0 Then _focus = Nodes(0)
            FocusedNode = _focus
        End Sub

        Private Shared Function IsAncestor(ancestor As TreeListNode, node As TreeListNode) As Boolean
            Dim _p = node
            While _p IsNot Nothing
                If _p Is ancestor Then Return True
                _p = _p.ParentNode
            End While
            Return False
        End Function

        Private Shared Function KeyText(value As Object) As String
            If value Is Nothing OrElse TypeOf value Is DBNull Then Return Nothing
            Return value.ToString()
        End Function

        Private Sub PopulateColumnsIfEmpty()
            If Columns.Count > 0 OrElse Not OptionsBehavior.AutoPopulateColumns Then Return
            PopulateColumns()
        End Sub

        ''' <summary>Creates a column for each field of the data source (key and parent fields only with PopulateServiceColumns).</summary>
        Public Sub PopulateColumns()
            Dim _props = RecordProperties()
            If _props Is Nothing Then Return
            For Each _p As PropertyDescriptor In _props
                If Columns.ColumnByFieldName(_p.Name) IsNot Nothing Then Continue For
                If Not OptionsBehavior.PopulateServiceColumns AndAlso (_p.Name = KeyFieldName OrElse _p.Name = ParentFieldName) Then Continue For
                If GetType(IList).IsAssignableFrom(_p.PropertyType) Then Continue For
                Dim _c = Columns.AddField(_p.Name)
                _c.Caption = _p.DisplayName
                _c.Visible = True
            Next
        End Sub

        Public Function GetDataRecordByNode(node As TreeListNode) As Object
            Return node?.Record
        End Function

        ''' <summary>The node of the data record at this index of the data source (node.Id).</summary>
        Public Function FindNodeByID(id As Integer) As TreeListNode
            Dim _found As TreeListNode = Nothing
            NodesIterator.DoOperation(Sub(n) If _found Is Nothing AndAlso n.Id = id Then _found = n)
            Return _found
        End Function

        ''' <summary>The node whose KeyFieldName value equals keyID.</summary>
        Public Function FindNodeByKeyID(keyID As Object) As TreeListNode
            Return FindNodeByFieldValue(KeyFieldName, keyID)
        End Function

        Public Function FindNodeByFieldValue(fieldName As String, value As Object) As TreeListNode
            Dim _k = KeyText(value)
            If _k Is Nothing Then Return Nothing
            Dim _found As TreeListNode = Nothing
            NodesIterator.DoOperation(Sub(n) If _found Is Nothing AndAlso KeyText(n.GetValue(fieldName)) = _k Then _found = n)
            Return _found
        End Function

        Public Function GetAllCheckedNodes() As List(Of TreeListNode)
            Dim _list As New List(Of TreeListNode)
            NodesIterator.DoOperation(Sub(n) If n.Checked Then _list.Add(n))
            Return _list
        End Function

        ''' <summary>Removes the node's record (and its children's) from the data source.</summary>
        Public Sub DeleteNode(node As TreeListNode)
            If node Is Nothing Then Return
            For Each _child In node.Nodes.ToList()
                DeleteNode(_child)
            Next
            If TypeOf node.Record Is DataRowView Then
                CType(node.Record, DataRowView).Delete()
            ElseIf _records IsNot Nothing AndAlso Not _records.IsReadOnly AndAlso Not _records.IsFixedSize Then
                _records.Remove(node.Record)
            End If
            If TypeOf _dataSource IsNot IBindingList Then RefreshDataSource()
        End Sub
#End Region

#Region "Expand, update, view"
        Public Sub ExpandAll()
            NodesIterator.DoOperation(Sub(n) n.ExpandedCore = n.HasChildren)
            RefreshView()
        End Sub

        Public Sub CollapseAll()
            NodesIterator.DoOperation(Sub(n) n.ExpandedCore = False)
            RefreshView()
        End Sub

        Public Sub BeginUpdate()
            _updates += 1
        End Sub

        Public Sub EndUpdate()
            If _updates > 0 Then _updates -= 1
            If _updates = 0 Then RefreshView()
        End Sub

        Public Overrides Sub Refresh()
            RefreshView()
            MyBase.Refresh()
        End Sub

        Public Sub BestFitColumns()
            BestFitColumns(False)
        End Sub

        ''' <summary>
        ''' applyAutoWidth is ignored: each visible column only takes the width of its widest text,
        ''' with no stretching to fill the control as DevExpress does when the argument is true.
        ''' </summary>
        Public Sub BestFitColumns(applyAutoWidth As Boolean)
            For Each _c In VisibleColumns
                BestFit(_c)
            Next
        End Sub

        ''' <summary>Gives the column the width of its widest text: the header (with room for the sort mark) and the shown
        ''' rows' cells, the first column's with their indent and expand mark.</summary>
        Friend Sub BestFit(column As TreeListColumn)
            Dim _gc = Grid.Columns.Cast(Of DataGridViewColumn).FirstOrDefault(Function(c) c.Tag Is column)
            If _gc Is Nothing Then Return
            Dim _width = TextRenderer.MeasureText(_gc.HeaderText, If(Grid.ColumnHeadersDefaultCellStyle.Font, Grid.Font)).Width + 24
            For Each _r As DataGridViewRow In Grid.Rows
                Dim _text = CStr(_r.Cells(_gc.Index).Value)
                If IsFirstColumn(_gc) Then _text = TreePrefix(CType(_r.Tag, TreeListNode)) & _text
                _width = Math.Max(_width, TextRenderer.MeasureText(_text, If(Grid.DefaultCellStyle.Font, Grid.Font)).Width + 8)
            Next
            _gc.Width = _width
        End Sub

        ''' <summary>
        ''' The expand mark is reported as Cell and the row header area is not mapped, so
        ''' HitInfoType Button and RowIndicator are never returned, while DevExpress gives Button
        ''' for the expand button and RowIndicator for the indicator.
        ''' </summary>
        Public Function CalcHitInfo(pt As Point) As TreeListHitInfo
            Dim _hit = Grid.HitTest(pt.X - Grid.Left, pt.Y - Grid.Top)
            Dim _info As New TreeListHitInfo
            If _hit.ColumnIndex >= 0 Then _info.Column = TryCast(Grid.Columns(_hit.ColumnIndex).Tag, TreeListColumn)
            Select Case _hit.Type
                Case DataGridViewHitTestType.ColumnHeader
                    _info.HitInfoType = HitInfoType.Column
                Case DataGridViewHitTestType.Cell
                    _info.Node = TryCast(Grid.Rows(_hit.RowIndex).Tag, TreeListNode)
                    _info.HitInfoType = If(Grid.Columns(_hit.ColumnIndex) Is _checkColumn, HitInfoType.NodeCheckBox, HitInfoType.Cell)
                Case DataGridViewHitTestType.None
                    _info.HitInfoType = HitInfoType.Empty
            End Select
            Return _info
        End Function

        Private Function RowOf(node As TreeListNode) As DataGridViewRow
            If node Is Nothing Then Return Nothing
            Return Grid.Rows.Cast(Of DataGridViewRow).FirstOrDefault(Function(r) r.Tag Is node)
        End Function

        ''' <summary>Shows the expanded nodes as rows under the visible columns (in VisibleIndex order).</summary>
        Friend Sub RefreshView()
            If _updates > 0 OrElse _filling Then Return
            _filling = True
            Try
                Grid.SuspendLayout()
                Grid.Rows.Clear()
                Grid.ColumnHeadersVisible = OptionsView.ShowColumns
                FindBox.Visible = OptionsFind.AlwaysVisible
                Grid.RowHeadersVisible = OptionsView.ShowIndicator
                Grid.CellBorderStyle = If(OptionsView.ShowHorzLines, DataGridViewCellBorderStyle.Single, DataGridViewCellBorderStyle.None)
                Dim _wanted = VisibleColumns
                If Not Grid.Columns.Contains(_checkColumn) Then Grid.Columns.Add(_checkColumn)
                _checkColumn.Visible = OptionsView.ShowCheckBoxes
                Dim _shown = Grid.Columns.Cast(Of DataGridViewColumn).Where(Function(c) c IsNot _checkColumn).ToList()
                If Not _shown.Select(Function(c) c.Tag).SequenceEqual(_wanted) Then _shown.ForEach(Sub(c) Grid.Columns.Remove(c))
                For i = 0 To _wanted.Count - 1
                    Dim _tc = _wanted(i)
                    Dim _gc = Grid.Columns.Cast(Of DataGridViewColumn).FirstOrDefault(Function(c) c.Tag Is _tc)
                    If _gc Is Nothing Then
                        _gc = New DataGridViewTextBoxColumn With {.Tag = _tc, .SortMode = DataGridViewColumnSortMode.NotSortable}
                        Grid.Columns.Add(_gc)
                    End If
                    _gc.HeaderText = _tc.GetCaption()
                    _gc.Width = Math.Max(_tc.Width, 5)
                    _gc.ToolTipText = _tc.ToolTip
                    _gc.ReadOnly = Not (OptionsBehavior.Editable AndAlso _tc.OptionsColumn.AllowEdit AndAlso Not _tc.OptionsColumn.ReadOnly)
                Next
                Dim _rows As New List(Of DataGridViewRow)
                AddRows(Nodes, _rows)
                Grid.Rows.AddRange(_rows.ToArray())
                Dim _row = RowOf(_focusedNode)
                If _row IsNot Nothing Then
                    Dim _cell = _row.Cells.Cast(Of DataGridViewCell).FirstOrDefault(Function(c) c.Visible AndAlso c.OwningColumn IsNot _checkColumn)
                    If _cell IsNot Nothing Then Grid.CurrentCell = _cell
                End If
                Grid.ResumeLayout()
            Finally
                _filling = False
            End Try
        End Sub

        ''' <summary>Shows changed values. While the grid edits a cell or ends its edit (and goes on to the next cell) the
        ''' rows stay and their cells take the new texts; else the rows are built again.</summary>
        Friend Sub RefreshValues()
            If _updates > 0 OrElse _filling Then Return
            If Not _endingEdit AndAlso Not Grid.IsCurrentCellInEditMode Then RefreshView() : Return
            For Each _r As DataGridViewRow In Grid.Rows
                For Each _c As DataGridViewCell In _r.Cells
                    If TypeOf _c.OwningColumn.Tag Is TreeListColumn AndAlso Not _c.IsInEditMode Then _c.Value = CType(_r.Tag, TreeListNode).GetDisplayText(_c.OwningColumn.Tag)
                Next
            Next
        End Sub

        ''' <summary>True when the node or one of its descendants shows the find panel's text.</summary>
        Private Function MatchesFind(node As TreeListNode) As Boolean
            Dim _text = FindBox.Text.Trim()
            If Not FindBox.Visible OrElse _text = "" Then Return True
            If VisibleColumns.Any(Function(c) node.GetDisplayText(c).IndexOf(_text, StringComparison.CurrentCultureIgnoreCase) >= 0) Then Return True
            Return node.Nodes.Any(AddressOf MatchesFind)
        End Function

        Private Sub AddRows(list As TreeListNodes, rows As List(Of DataGridViewRow))
            Dim _sort = Columns.FirstOrDefault(Function(c) c.SortOrder <> SortOrder.None)
            Dim _nodes As IEnumerable(Of TreeListNode) = list
            If _sort IsNot Nothing Then
                Dim _key = Function(n As TreeListNode) As IComparable
                               Dim _v = n.GetValue(_sort)
                               Return If(TypeOf _v Is IComparable AndAlso TypeOf _v IsNot DBNull, CType(_v, IComparable), "")
                           End Function
                _nodes = If(_sort.SortOrder = SortOrder.Ascending, _nodes.OrderBy(_key, Comparer(Of IComparable).Create(AddressOf CompareValues)), _nodes.OrderByDescending(_key, Comparer(Of IComparable).Create(AddressOf CompareValues)))
            End If
            For Each _n In _nodes
                If Not _n.Visible OrElse Not MatchesFind(_n) Then Continue For
                Dim _row As New DataGridViewRow With {.Tag = _n}
                _row.CreateCells(Grid)
                _row.Cells(_checkColumn.Index).Value = _n.CheckState
                For Each _gc As DataGridViewColumn In Grid.Columns
                    Dim _tc = TryCast(_gc.Tag, TreeListColumn)
                    If _tc IsNot Nothing Then _row.Cells(_gc.Index).Value = _n.GetDisplayText(_tc)
                Next
                rows.Add(_row)
                If _n.Expanded OrElse (FindBox.Visible AndAlso FindBox.Text.Trim() <> "") Then AddRows(_n.Nodes, rows)
            Next
        End Sub

        Private Shared Function CompareValues(a As IComparable, b As IComparable) As Integer
            If a.GetType() Is b.GetType() Then Return a.CompareTo(b)
            Return String.Compare(a.ToString(), b.ToString(), StringComparison.CurrentCulture)
        End Function

        ''' <summary>A header click sorts the nodes of each level by that column (ascending, descending, none).</summary>
        Private Sub Grid_ColumnHeaderMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs)
            Dim _tc = TryCast(Grid.Columns(e.ColumnIndex).Tag, TreeListColumn)
            If e.Button <> MouseButtons.Left OrElse _tc Is Nothing OrElse Not _tc.OptionsColumn.AllowSort Then Return
            ' Clicks cycle through ascending, descending and none, so a third click removes the
            ' sort, whereas in DevExpress a plain header click switches between ascending and
            ' descending and Ctrl+click clears the sort.
            Dim _next = If(_tc.SortOrder = SortOrder.None, SortOrder.Ascending, If(_tc.SortOrder = SortOrder.Ascending, SortOrder.Descending, SortOrder.None))
            For Each _c In Columns
                _c.SortOrder = SortOrder.None
            Next
            _tc.SortOrder = _next
            RefreshView()
            Grid.Columns(e.ColumnIndex).HeaderCell.SortGlyphDirection = _next
        End Sub

        Private Function IsFirstColumn(gc As DataGridViewColumn) As Boolean
            Return gc.Tag IsNot Nothing AndAlso gc.Tag Is VisibleColumns.FirstOrDefault()
        End Function

        ''' <summary>Indent and expand mark (+ / -) shown before a node's text in the first column.</summary>
        Private Shared Function TreePrefix(node As TreeListNode) As String
            Return New String(ChrW(&HA0), node.Level * 4) & If(node.HasChildren, If(node.Expanded, "-" & ChrW(&HA0), "+" & ChrW(&HA0)), New String(ChrW(&HA0), 3))
        End Function

        ''' <summary>The first shown column is indented by level and carries the expand button (+/-).</summary>
        Private Sub Grid_CellFormatting(sender As Object, e As DataGridViewCellFormattingEventArgs)
            If e.RowIndex < 0 Then Return
            Dim _n = TryCast(Grid.Rows(e.RowIndex).Tag, TreeListNode)
            Dim _gc = Grid.Columns(e.ColumnIndex)
            If _n Is Nothing Then Return
            If IsFirstColumn(_gc) Then
                e.Value = TreePrefix(_n) & CStr(e.Value)
                e.FormattingApplied = True
            End If
            Dim _tc = TryCast(_gc.Tag, TreeListColumn)
            Dim _style As New DevExpress.Utils.AppearanceObject
            RaiseEvent NodeCellStyle(Me, New GetCustomNodeCellStyleEventArgs(_n, _tc, _style))
            If _style.BackColor <> Color.Empty Then e.CellStyle.BackColor = _style.BackColor
            If _style.ForeColor <> Color.Empty Then e.CellStyle.ForeColor = _style.ForeColor
            If _style.Options.UseFont AndAlso _style.Font IsNot Nothing Then e.CellStyle.Font = _style.Font
        End Sub

        Private Sub Grid_CellPainting(sender As Object, e As DataGridViewCellPaintingEventArgs)
            If e.RowIndex < 0 OrElse e.ColumnIndex < 0 Then Return
            Dim _n = TryCast(Grid.Rows(e.RowIndex).Tag, TreeListNode)
            Dim _gc = Grid.Columns(e.ColumnIndex)
            If _n Is Nothing Then Return
            Dim _tc = TryCast(_gc.Tag, TreeListColumn)
            If _tc IsNot Nothing Then
                Dim _args As New CustomDrawNodeCellEventArgs(_n, _tc, e.Graphics, e.CellBounds, CStr(e.FormattedValue)) With {
                    .EditViewInfo = New XtraEditors.ViewInfo.BaseEditViewInfo(_tc.ColumnEdit) With {.Bounds = e.CellBounds, .EditValue = _n.GetValue(_tc), .DisplayText = CStr(e.FormattedValue)}}
                RaiseEvent CustomDrawNodeCell(Me, _args)
                If _args.Handled Then e.Handled = True : Return
                If _args.EditViewInfo.ShowErrorIcon Then
                    e.Paint(e.CellBounds, DataGridViewPaintParts.All)
                    Dim _icon = If(_args.EditViewInfo.ErrorIcon, SystemIcons.Error.ToBitmap())
                    e.Graphics.DrawImage(_icon, New Rectangle(e.CellBounds.Right - e.CellBounds.Height + 2, e.CellBounds.Top + 2, e.CellBounds.Height - 4, e.CellBounds.Height - 4))
                    Grid.Rows(e.RowIndex).Cells(e.ColumnIndex).ToolTipText = _args.EditViewInfo.ErrorIconText
                    e.Handled = True
                    Return
                End If
            End If
        End Sub

        Private Sub Grid_CellMouseDown(sender As Object, e As DataGridViewCellMouseEventArgs)
            If e.RowIndex < 0 OrElse e.ColumnIndex < 0 Then Return
            Dim _n = TryCast(Grid.Rows(e.RowIndex).Tag, TreeListNode)
            If e.Button = MouseButtons.Right Then
                Grid.CurrentCell = Grid.Rows(e.RowIndex).Cells(If(Grid.Columns(e.ColumnIndex).Visible, e.ColumnIndex, 0))
                Dim _cellRect = Grid.GetCellDisplayRectangle(e.ColumnIndex, e.RowIndex, False)
                ShowMenu(New Point(_cellRect.X + e.X, _cellRect.Y + e.Y))
            ElseIf e.Button = MouseButtons.Left AndAlso _n IsNot Nothing AndAlso _n.HasChildren AndAlso IsFirstColumn(Grid.Columns(e.ColumnIndex)) AndAlso e.X < TextRenderer.MeasureText(TreePrefix(_n), Grid.Font).Width + 4 Then
                _n.Expanded = Not _n.Expanded
            End If
        End Sub

        ''' <summary>A click gives the tree the keyboard (Mono's grid does not take it by itself); a right click outside the
        ''' cells (a column header, the empty area), where Mono's grid raises no CellMouseDown, shows that place's menu.</summary>
        Private Sub Grid_MouseDown(sender As Object, e As MouseEventArgs)
            If Not Grid.Focused Then Grid.Focus()
            If e.Button = MouseButtons.Right AndAlso Grid.HitTest(e.X, e.Y).Type <> DataGridViewHitTestType.Cell Then ShowMenu(e.Location)
        End Sub

        ''' <summary>Raises PopupMenuShowing with a menu for the clicked place and shows the menu the handlers filled.</summary>
        Private Sub ShowMenu(gridPoint As Point)
            Dim _pt As New Point(gridPoint.X + Grid.Left, gridPoint.Y + Grid.Top)
            Dim _hit = CalcHitInfo(_pt)
            Dim _menu As New Menu.TreeListMenu(Me) With {.HitInfo = _hit}
            If _hit.HitInfoType = HitInfoType.Column AndAlso _hit.Column IsNot Nothing AndAlso OptionsMenu.EnableColumnMenu Then
                Dim _col = _hit.Column
                _menu.Items.Add(New DevExpress.Utils.Menu.DXMenuItem("Best Fit", Sub() BestFitColumns()))
                _menu.Items.Add(New DevExpress.Utils.Menu.DXMenuItem("Hide This Column", Sub() _col.Visible = False))
                _menu.Items.Add(New DevExpress.Utils.Menu.DXMenuItem("Show All Columns", Sub() Columns.Where(Function(c) Not c.Visible AndAlso c.OptionsColumn.ShowInCustomizationForm).ToList().ForEach(Sub(c) c.Visible = True)))
            End If
            Dim _e As New PopupMenuShowingEventArgs(_menu, _pt, _hit)
            RaiseEvent PopupMenuShowing(Me, _e)
            If _e.Allow AndAlso _e.Menu IsNot Nothing Then _e.Menu.Show(Me, _pt)
        End Sub

        Private Sub Grid_CellContentClick(sender As Object, e As DataGridViewCellEventArgs)
            If e.RowIndex < 0 OrElse Grid.Columns(e.ColumnIndex) IsNot _checkColumn Then Return
            Dim _n = TryCast(Grid.Rows(e.RowIndex).Tag, TreeListNode)
            Grid.EndEdit()
            If _n IsNot Nothing Then
                Dim _e As New CheckNodeEventArgs(_n, _n.CheckState, If(_n.CheckState = CheckState.Checked, CheckState.Unchecked, CheckState.Checked))
                RaiseEvent BeforeCheckNode(Me, _e)
                If _e.CanCheck Then _n.CheckStateCore = _e.State
                Grid.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = _n.CheckState
                If _e.CanCheck Then RaiseEvent AfterCheckNode(Me, New NodeEventArgs(_n))
            End If
        End Sub

        Private Sub Grid_CurrentCellChanged(sender As Object, e As EventArgs)
            If _filling OrElse Grid.CurrentRow Is Nothing Then Return
            FocusedNode = TryCast(Grid.CurrentRow.Tag, TreeListNode)
        End Sub

        Private Sub Grid_CellBeginEdit(sender As Object, e As DataGridViewCellCancelEventArgs)
            If Grid.Columns(e.ColumnIndex) Is _checkColumn Then Return
            Dim _e As New CancelEventArgs
            RaiseEvent ShowingEditor(Me, _e)
            e.Cancel = _e.Cancel
        End Sub

        Private Sub Grid_CellEndEdit(sender As Object, e As DataGridViewCellEventArgs)
            If _filling Then Return
            _endingEdit = True
            Try
                StoreEditedValue(e)
            Finally
                _endingEdit = False
            End Try
        End Sub

        Private Sub StoreEditedValue(e As DataGridViewCellEventArgs)
            Dim _n = TryCast(Grid.Rows(e.RowIndex).Tag, TreeListNode)
            Dim _tc = TryCast(Grid.Columns(e.ColumnIndex).Tag, TreeListColumn)
            If _n Is Nothing OrElse _tc Is Nothing Then Return
            Dim _cell = Grid.Rows(e.RowIndex).Cells(e.ColumnIndex)
            ' The first column's editor starts from the shown text, the indent and expand mark included.
            If IsFirstColumn(_cell.OwningColumn) AndAlso TypeOf _cell.Value Is String AndAlso CStr(_cell.Value).StartsWith(TreePrefix(_n)) Then _cell.Value = CStr(_cell.Value).Substring(TreePrefix(_n).Length)
            Dim _value = _cell.Value
            If Equals(CStr(If(_n.GetValue(_tc), "").ToString()), CStr(If(_value, "").ToString())) Then Return
            RaiseEvent CellValueChanging(Me, New CellValueChangedEventArgs(_n, _tc, _value))
            Try
                _n.SetValue(_tc, _value)
            Catch ex As Exception
                Dim _e As New XtraEditors.Controls.InvalidValueExceptionEventArgs(ex.Message, _value) With {.Exception = ex}
                RaiseEvent InvalidValueException(Me, _e)
                If _e.ExceptionMode = XtraEditors.Controls.ExceptionMode.DisplayError Then MessageBox.Show(FindForm(), _e.ErrorText, If(_e.WindowCaption, "Error"))
                Grid.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = _n.GetDisplayText(_tc)
                Return
            End Try
            RaiseEvent CellValueChanged(Me, New CellValueChangedEventArgs(_n, _tc, _n.GetValue(_tc)))
        End Sub

        Private Sub Grid_RowValidating(sender As Object, e As DataGridViewCellCancelEventArgs)
            If _filling Then Return
            Dim _n = TryCast(Grid.Rows(e.RowIndex).Tag, TreeListNode)
            If _n Is Nothing OrElse Not Grid.IsCurrentRowDirty Then Return
            Dim _e As New ValidateNodeEventArgs(_n)
            RaiseEvent ValidateNode(Me, _e)
            e.Cancel = Not _e.Valid
        End Sub

        Friend Sub RaiseExpand(node As TreeListNode, expanded As Boolean)
            If expanded Then RaiseEvent AfterExpand(Me, New NodeEventArgs(node)) Else RaiseEvent AfterCollapse(Me, New NodeEventArgs(node))
        End Sub

        Friend Function DisplayValue(node As TreeListNode, column As TreeListColumn) As Object
            Dim _e As New GetNodeDisplayValueEventArgs(node, column, node.GetValue(column))
            RaiseEvent GetNodeDisplayValue(Me, _e)
            Return _e.Value
        End Function
#End Region

#Region "Layout"
        ''' <summary>Writes the key fields, the columns (field, name, caption, visibility, order, width) and view options as XML.</summary>
        Public Sub SaveLayoutToStream(stream As Stream)
            Dim _x As New XElement("TreeListLayout", New XAttribute("KeyFieldName", KeyFieldName), New XAttribute("ParentFieldName", ParentFieldName),
                New XElement("OptionsView", From p In GetType(TreeListOptionsView).GetProperties() Where p.CanWrite Select New XAttribute(p.Name, p.GetValue(OptionsView))),
                From c In Columns Select New XElement("Column", New XAttribute("Name", If(c.Name, "")), New XAttribute("FieldName", If(c.FieldName, "")),
                    New XAttribute("Caption", If(c.Caption, "")), New XAttribute("Visible", c.Visible), New XAttribute("VisibleIndex", c.VisibleIndex),
                    New XAttribute("Width", c.Width), New XAttribute("SortOrder", c.SortOrder)))
            _x.Save(stream)
        End Sub

        ''' <summary>
        ''' options is ignored here and in the other overloads that take it: the same fixed set of
        ''' key fields, view options and column settings is always written or read, while DevExpress
        ''' lets the layout options pick what is stored.
        ''' </summary>
        Public Sub SaveLayoutToStream(stream As Stream, options As Object)
            SaveLayoutToStream(stream)
        End Sub

        Public Sub SaveLayoutToXml(xmlFile As String)
            Using _fs As New FileStream(xmlFile, FileMode.Create)
                SaveLayoutToStream(_fs)
            End Using
        End Sub

        Public Sub SaveLayoutToXml(xmlFile As String, options As Object)
            SaveLayoutToXml(xmlFile)
        End Sub

        ''' <summary>Applies a layout written by SaveLayoutToStream: the key fields, the view options, and the columns
        ''' (matched by Name, then FieldName).</summary>
        Public Sub RestoreLayoutFromStream(stream As Stream)
            Dim _x = XElement.Load(stream)
            BeginUpdate()
            Try
                Dim _key = If(CStr(_x.@KeyFieldName), _keyFieldName), _parent = If(CStr(_x.@ParentFieldName), _parentFieldName)
                If _key <> _keyFieldName OrElse _parent <> _parentFieldName Then
                    _keyFieldName = _key : _parentFieldName = _parent
                    RefreshDataSource()
                End If
                Dim _ov = _x.Element("OptionsView")
                If _ov IsNot Nothing Then
                    For Each _p In GetType(TreeListOptionsView).GetProperties().Where(Function(p) p.CanWrite)
                        Dim _a = _ov.Attribute(_p.Name)
                        If _a IsNot Nothing Then _p.SetValue(OptionsView, If(_p.PropertyType.IsEnum, [Enum].Parse(_p.PropertyType, _a.Value), Convert.ChangeType(_a.Value, _p.PropertyType)))
                    Next
                End If
                For Each _e In _x.Elements("Column")
                    Dim _name = CStr(_e.@Name), _field = CStr(_e.@FieldName)
                    Dim _c = If(String.IsNullOrEmpty(_name), Nothing, Columns.ColumnByName(_name))
                    If _c Is Nothing AndAlso Not String.IsNullOrEmpty(_field) Then _c = Columns.ColumnByFieldName(_field)
                    If _c Is Nothing Then
                        If Not OptionsLayout.AddNewColumns OrElse String.IsNullOrEmpty(_field) Then Continue For
                        _c = Columns.AddField(_field)
                        _c.Name = _name
                    End If
                    _c.Caption = CStr(_e.@Caption)
                    _c.WidthCore = CInt(_e.@Width)
                    _c.SortOrder = [Enum].Parse(GetType(SortOrder), If(CStr(_e.@SortOrder), "None"))
                    _c.VisibleIndexCore = If(CBool(_e.@Visible), CInt(_e.@VisibleIndex), -1)
                Next
            Finally
                EndUpdate()
            End Try
        End Sub

        Public Sub RestoreLayoutFromStream(stream As Stream, options As Object)
            RestoreLayoutFromStream(stream)
        End Sub

        Public Sub RestoreLayoutFromXml(xmlFile As String)
            Using _fs As New FileStream(xmlFile, FileMode.Open, FileAccess.Read)
                RestoreLayoutFromStream(_fs)
            End Using
        End Sub

        Public Sub RestoreLayoutFromXml(xmlFile As String, options As Object)
            RestoreLayoutFromXml(xmlFile)
        End Sub
#End Region

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
            BeginUpdate()
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            EndUpdate()
        End Sub

        ''' <summary>The shown rows as text lines (indented by level, cells separated by tabs) for printing.</summary>
        Public Function GetPrintLines() As List(Of String) Implements XtraPrinting.IPrintable.GetPrintLines
            Dim _lines As New List(Of String) From {String.Join(vbTab, VisibleColumns.Select(Function(c) c.GetCaption()))}
            For Each _r As DataGridViewRow In Grid.Rows
                Dim _n = CType(_r.Tag, TreeListNode)
                _lines.Add(New String(" "c, _n.Level * 4) & String.Join(vbTab, VisibleColumns.Select(Function(c) _n.GetDisplayText(c))))
            Next
            Return _lines
        End Function
    End Class

End Namespace
