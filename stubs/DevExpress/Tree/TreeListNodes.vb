' Stand-in for DevExpress.XtraTreeList.Nodes, .Nodes.Operations, .Columns and .Menu: tree nodes over data records,
' node iteration, tree list columns and the tree list's popup menu.
Imports System.ComponentModel
Imports System.Collections.ObjectModel
Imports System.Windows.Forms

Namespace DevExpress.XtraTreeList.Nodes

    ''' <summary>A node of a TreeList: one data record (Id = its index in the data source) and its child nodes.</summary>
    Partial Public Class TreeListNode
        Private _expanded As Boolean
        Private _checkState As CheckState

        Public Sub New(id As Integer, treeList As TreeList)
            Me.Id = id
            Me.TreeList = treeList
            Nodes = New TreeListNodes(treeList, Me)
        End Sub

        Public ReadOnly Property Id As Integer
        Public ReadOnly Property TreeList As TreeList
        Public ReadOnly Property Nodes As TreeListNodes
        Public Property ParentNode As TreeListNode
        Public Property Tag As Object
        Public Property Visible As Boolean = True
        Friend Property Record As Object

        Public ReadOnly Property Level As Integer
            Get
                Return If(ParentNode Is Nothing, 0, ParentNode.Level + 1)
            End Get
        End Property

        Public ReadOnly Property HasChildren As Boolean
            Get
                Return Nodes.Count > 0
            End Get
        End Property

        Public ReadOnly Property Focused As Boolean
            Get
                Return TreeList IsNot Nothing AndAlso TreeList.FocusedNode Is Me
            End Get
        End Property

        Friend Property ExpandedCore As Boolean
            Get
                Return _expanded
            End Get
            Set(value As Boolean)
                _expanded = value
            End Set
        End Property

        Public Property Expanded As Boolean
            Get
                Return _expanded
            End Get
            Set(value As Boolean)
                If value = _expanded Then Return
                _expanded = value
                TreeList?.RefreshView()
                TreeList?.RaiseExpand(Me, value)
            End Set
        End Property

        Public Sub ExpandAll()
            Dim _all As New List(Of TreeListNode) From {Me}
            Dim i = 0
            While i < _all.Count
                _all(i).ExpandedCore = _all(i).HasChildren
                _all.AddRange(_all(i).Nodes)
                i += 1
            End While
            TreeList?.RefreshView()
        End Sub

        Friend Property CheckStateCore As CheckState
            Get
                Return _checkState
            End Get
            Set(value As CheckState)
                _checkState = value
            End Set
        End Property

        Public Property CheckState As CheckState
            Get
                Return _checkState
            End Get
            Set(value As CheckState)
                _checkState = value
                TreeList?.RefreshView()
            End Set
        End Property

        Public Property Checked As Boolean
            Get
                Return _checkState = CheckState.Checked
            End Get
            Set(value As Boolean)
                CheckState = If(value, CheckState.Checked, CheckState.Unchecked)
            End Set
        End Property

        Private Function FieldOf(column As Object) As String
            If TypeOf column Is Columns.TreeListColumn Then Return CType(column, Columns.TreeListColumn).FieldName
            If TypeOf column Is Integer AndAlso TreeList IsNot Nothing Then Return TreeList.Columns(CInt(column)).FieldName
            Return If(column, "").ToString()
        End Function

        ''' <summary>The value of a column (a TreeListColumn, a field name or a column index) in this node's record.</summary>
        Public Function GetValue(column As Object) As Object
            If TreeList Is Nothing Then Return Nothing
            Return TreeList.GetRecordValue(Record, FieldOf(column))
        End Function

        Public Sub SetValue(column As Object, value As Object)
            If TreeList Is Nothing Then Return
            TreeList.SetRecordValue(Record, FieldOf(column), value)
            TreeList.RefreshValues()
        End Sub

        Default Public Property Item(column As Object) As Object
            Get
                Return GetValue(column)
            End Get
            Set(value As Object)
                SetValue(column, value)
            End Set
        End Property

        ''' <summary>The text a cell shows: the display value (GetNodeDisplayValue) with the column's format string.</summary>
        Public Function GetDisplayText(column As Object) As String
            Dim _col = TryCast(column, Columns.TreeListColumn)
            If _col Is Nothing AndAlso TreeList IsNot Nothing Then _col = TreeList.Columns.ColumnByFieldName(FieldOf(column))
            Dim _value = If(_col IsNot Nothing AndAlso TreeList IsNot Nothing, TreeList.DisplayValue(Me, _col), GetValue(column))
            If _value Is Nothing OrElse TypeOf _value Is DBNull Then Return String.Empty
            If _col Is Nothing OrElse String.IsNullOrEmpty(_col.Format.FormatString) Then Return _value.ToString()
            If TypeOf _value Is String AndAlso IsNumeric(_value) Then _value = CDec(_value)
            Return _col.Format.GetDisplayText(_value)
        End Function

    End Class

    ''' <summary>The child nodes of a node (or the root nodes of a tree list).</summary>
    Partial Public Class TreeListNodes
        Inherits ReadOnlyCollection(Of TreeListNode)

        Public Sub New(treeList As TreeList, owner As TreeListNode)
            MyBase.New(New List(Of TreeListNode))
            Me.TreeList = treeList
            ParentNode = owner
        End Sub

        Public ReadOnly Property TreeList As TreeList
        Public ReadOnly Property ParentNode As TreeListNode

        Friend Sub AddCore(node As TreeListNode)
            node.ParentNode = ParentNode
            Items.Add(node)
        End Sub

        Friend Sub ClearCore()
            Items.Clear()
        End Sub
    End Class

End Namespace

Namespace DevExpress.XtraTreeList.Nodes.Operations

    ''' <summary>An operation run on each node by TreeListNodesIterator.</summary>
    Partial Public MustInherit Class TreeListOperation
        Public MustOverride Sub Execute(node As TreeListNode)
        Public Overridable Function NeedsVisitChildren(node As TreeListNode) As Boolean
            Return True
        End Function
    End Class

    ''' <summary>Visits every node of a tree list, parents before their children.</summary>
    Partial Public Class TreeListNodesIterator
        Private ReadOnly _treeList As TreeList

        Public Sub New(treeList As TreeList)
            _treeList = treeList
        End Sub

        Public Sub DoOperation(operation As Action(Of TreeListNode))
            DoLocalOperation(operation, _treeList.Nodes)
        End Sub

        Public Sub DoOperation(operation As TreeListOperation)
            DoLocalOperation(operation, _treeList.Nodes)
        End Sub

        Public Sub DoLocalOperation(operation As Action(Of TreeListNode), nodes As TreeListNodes)
            For Each _n In nodes.ToList()
                operation(_n)
                DoLocalOperation(operation, _n.Nodes)
            Next
        End Sub

        Public Sub DoLocalOperation(operation As TreeListOperation, nodes As TreeListNodes)
            For Each _n In nodes.ToList()
                operation.Execute(_n)
                If operation.NeedsVisitChildren(_n) Then DoLocalOperation(operation, _n.Nodes)
            Next
        End Sub
    End Class

End Namespace

Namespace DevExpress.XtraTreeList.Columns

    Partial Public Class OptionsColumn
        Public Property AllowEdit As Boolean = True
        Public Property [ReadOnly] As Boolean
        Public Property AllowSort As Boolean = True
        Public Property ShowInCustomizationForm As Boolean = True
    End Class

    ''' <summary>A column of a TreeList: the data field it shows, its caption, visibility, position and width.</summary>
    <DesignTimeVisible(False), ToolboxItem(False)>
    Partial Public Class TreeListColumn
        Inherits Component

        Private _caption As String = String.Empty
        Private _visibleIndex As Integer = -1
        Private _width As Integer = 75
        Private _fieldName As String = String.Empty

        Public Property TreeList As TreeList
        Public Property Name As String = String.Empty
        Public Property Tag As Object
        Public Property ToolTip As String = String.Empty
        Public Property ColumnEdit As XtraEditors.Repository.RepositoryItem
        Public Property SortOrder As SortOrder
        Public Property MinWidth As Integer = 20
        Public ReadOnly Property OptionsColumn As New OptionsColumn
        Public ReadOnly Property Format As New DevExpress.Utils.FormatInfo

        Public Property FieldName As String
            Get
                Return _fieldName
            End Get
            Set(value As String)
                _fieldName = If(value, String.Empty)
                Changed()
            End Set
        End Property

        Public Property Caption As String
            Get
                Return _caption
            End Get
            Set(value As String)
                _caption = If(value, String.Empty)
                Changed()
            End Set
        End Property

        ''' <summary>The caption shown: Caption, or the field name split into words.</summary>
        Public Function GetCaption() As String
            If Not String.IsNullOrEmpty(_caption) Then Return _caption
            Return Text.RegularExpressions.Regex.Replace(_fieldName, "(?<=[a-z])(?=[A-Z])", " ")
        End Function

        Public Property CustomizationCaption As String = String.Empty

        Public Property Visible As Boolean
            Get
                Return _visibleIndex >= 0
            End Get
            Set(value As Boolean)
                If value = Visible Then Return
                If value Then
                    _visibleIndex = If(TreeList Is Nothing, 0, TreeList.Columns.Where(Function(c) c.Visible).Select(Function(c) c.VisibleIndex + 1).DefaultIfEmpty(0).Max())
                Else
                    _visibleIndex = -1
                End If
                Changed()
            End Set
        End Property

        Public Property VisibleIndex As Integer
            Get
                Return _visibleIndex
            End Get
            Set(value As Integer)
                ' Only this column's index changes here, and the same holds when a column is
                ' hidden, so two visible columns can end up sharing an index or leaving a gap.
                ' DevExpress renumbers the other visible columns so their indices stay
                ' consecutive.
                _visibleIndex = Math.Max(-1, value)
                Changed()
            End Set
        End Property

        Friend WriteOnly Property VisibleIndexCore As Integer
            Set(value As Integer)
                _visibleIndex = value
            End Set
        End Property

        Public Property Width As Integer
            Get
                Return _width
            End Get
            Set(value As Integer)
                _width = Math.Max(value, MinWidth)
                Changed()
            End Set
        End Property

        Friend WriteOnly Property WidthCore As Integer
            Set(value As Integer)
                _width = value
            End Set
        End Property

        Private Sub Changed()
            TreeList?.RefreshView()
        End Sub

        Public Sub BestFit()
            TreeList?.BestFit(Me)
        End Sub

        Public Overrides Function ToString() As String
            Return GetCaption()
        End Function
    End Class

    ''' <summary>The columns of a TreeList; the string indexer finds a column by FieldName.</summary>
    Partial Public Class TreeListColumnCollection
        Inherits Collection(Of TreeListColumn)

        Private ReadOnly _treeList As TreeList

        Public Sub New(treeList As TreeList)
            _treeList = treeList
        End Sub

        Default Public Overloads ReadOnly Property Item(fieldName As String) As TreeListColumn
            Get
                Return ColumnByFieldName(fieldName)
            End Get
        End Property

        Public Function ColumnByFieldName(fieldName As String) As TreeListColumn
            Return Me.FirstOrDefault(Function(c) String.Equals(c.FieldName, fieldName, StringComparison.OrdinalIgnoreCase))
        End Function

        Public Function ColumnByName(name As String) As TreeListColumn
            Return Me.FirstOrDefault(Function(c) String.Equals(c.Name, name, StringComparison.OrdinalIgnoreCase))
        End Function

        ''' <summary>Adds a new hidden column.</summary>
        Public Overloads Function Add() As TreeListColumn
            Dim _c As New TreeListColumn
            Add(_c)
            Return _c
        End Function

        Public Function AddField(fieldName As String) As TreeListColumn
            Dim _c = Add()
            _c.FieldName = fieldName
            _c.Name = "col" & fieldName
            Return _c
        End Function

        Public Sub AddRange(columns As TreeListColumn())
            For Each _c In columns
                Add(_c)
            Next
        End Sub

        Protected Overrides Sub InsertItem(index As Integer, item As TreeListColumn)
            item.TreeList = _treeList
            MyBase.InsertItem(index, item)
            _treeList.RefreshView()
        End Sub

        Protected Overrides Sub RemoveItem(index As Integer)
            Me(index).TreeList = Nothing
            MyBase.RemoveItem(index)
            _treeList.RefreshView()
        End Sub

        Protected Overrides Sub ClearItems()
            MyBase.ClearItems()
            _treeList.RefreshView()
        End Sub
    End Class

End Namespace

Namespace DevExpress.XtraTreeList.Menu

    ''' <summary>The popup menu a TreeList offers in PopupMenuShowing; handlers add items, the tree list shows it.</summary>
    Partial Public Class TreeListMenu
        Inherits DevExpress.Utils.Menu.DXPopupMenu
        Public Sub New(treeList As TreeList)
            Me.TreeList = treeList
        End Sub

        Public ReadOnly Property TreeList As TreeList
        Public Property HitInfo As TreeListHitInfo

        Friend Sub Show(owner As Control, pt As Point)
            If Items.Count > 0 Then ShowPopup(owner, pt)
        End Sub
    End Class

End Namespace
