' Stand-in for DevExpress.XtraPivotGrid: a PivotGridControl shows its DataSource aggregated by its row, column and
' data fields (FieldName, Area, SummaryType) in a DataGridView; cells give their underlying rows as drill-down source.
Imports System.ComponentModel
Imports System.IO
Imports System.Collections.ObjectModel

Namespace DevExpress.XtraPivotGrid

    Public Enum PivotArea
        RowArea
        ColumnArea
        FilterArea
        DataArea
    End Enum
    Public Enum PivotSummaryType
        Count
        Sum
        Min
        Max
        Average
    End Enum
    Public Enum PivotTotalsVisibility
        AutomaticTotals
        None
    End Enum
    Public Enum PivotRowTotalsLocation
        Near
        Far
        Tree
    End Enum
    Public Enum PivotGridScrolling
        CellsArea
        Control
    End Enum
    Public Enum PivotGridHitTest
        None
        HeadersArea
        Value
        Cell
    End Enum
    Public Enum PivotGridMenuType
        Header
        FieldValue
        Cell
    End Enum

    ''' <summary>Turns a data source (DataTable, DataView, BindingSource, list of objects) into a DataTable.</summary>
    Friend Module VizData
        Function ToTable(ds As Object) As DataTable
            If ds Is Nothing Then Return Nothing
            If TypeOf ds Is DataTable Then Return ds
            If TypeOf ds Is DataView Then Return CType(ds, DataView).ToTable()
            Dim list = ListBindingHelper.GetList(ds)
            If TypeOf list Is DataView Then Return CType(list, DataView).ToTable()
            Dim t As New DataTable
            Dim props = ListBindingHelper.GetListItemProperties(ds)
            For Each p As PropertyDescriptor In props
                t.Columns.Add(p.Name, If(Nullable.GetUnderlyingType(p.PropertyType), p.PropertyType))
            Next
            If TypeOf list Is IEnumerable Then
                For Each o In CType(list, IEnumerable)
                    t.Rows.Add((From p As PropertyDescriptor In props Select If(p.GetValue(o), DBNull.Value)).ToArray())
                Next
            End If
            Return t
        End Function
        Function ToNumber(v As Object) As Double
            Dim d As Double
            If v Is Nothing OrElse IsDBNull(v) Then Return 0
            Return If(Double.TryParse(CStr(v), d), d, 0)
        End Function
    End Module

    Public Class PivotGridFieldBase
        Public Property FieldName As String = ""
        Public Property Caption As String = ""
        Public Property Area As PivotArea = PivotArea.FilterArea
        Public Property AreaIndex As Integer
        Public Property Visible As Boolean = True
        Public Property SummaryType As PivotSummaryType = PivotSummaryType.Sum
        ''' <summary>
        ''' TotalsVisibility is kept and saved in the layout, but it has no effect on the table in
        ''' this stub, which shows no per-field totals, unlike DevExpress, where it controls a
        ''' field's totals.
        ''' </summary>
        Public Property TotalsVisibility As PivotTotalsVisibility
        Public Property Name As String = ""
        <Browsable(False)> Public ReadOnly Property IsColumnOrRow As Boolean
            Get
                Return Area = PivotArea.ColumnArea OrElse Area = PivotArea.RowArea
            End Get
        End Property
        <Browsable(False)> Public ReadOnly Property IsColumn As Boolean
            Get
                Return Area = PivotArea.ColumnArea
            End Get
        End Property
        Public Overrides Function ToString() As String
            Return If(Caption = "", FieldName, Caption)
        End Function
    End Class

    Partial Public Class PivotGridField
        Inherits PivotGridFieldBase
        ''' <summary>
        ''' Collapsed works per field in this stub: RefreshData drops every row or column field
        ''' after the first collapsed one, so that field's values are shown alone. In DevExpress,
        ''' field values are collapsed and expanded one value at a time.
        ''' </summary>
        Friend Collapsed As Boolean
        <Browsable(False)> Public Property PivotGrid As PivotGridControl
        ''' <summary>Cell and value display formats: kept for the property dialog.</summary>
        Public ReadOnly Property CellFormat As New PivotFormat
        ''' <summary>
        ''' CellFormat.FormatString is saved and restored with the layout, but this stub never
        ''' applies it or ValueFormat to the shown cells, unlike DevExpress, where these formats
        ''' change the displayed text.
        ''' </summary>
        Public ReadOnly Property ValueFormat As New PivotFormat
        <Browsable(False)> Public ReadOnly Property Index As Integer
            Get
                Return If(PivotGrid Is Nothing, -1, PivotGrid.Fields.IndexOf(Me))
            End Get
        End Property
        Public Sub New()
        End Sub
        Public Sub New(fieldName As String, area As PivotArea)
            Me.FieldName = fieldName
            Me.Area = area
        End Sub
        Public Sub ExpandAll()
            Collapsed = False
            PivotGrid?.RefreshData()
        End Sub
        Public Sub CollapseAll()
            Collapsed = True
            PivotGrid?.RefreshData()
        End Sub
    End Class

    Public Class PivotFormat
        Public Property FormatString As String = ""
    End Class

    Partial Public Class PivotGridFieldCollection
        Inherits Collection(Of PivotGridField)
        Private ReadOnly _owner As PivotGridControl
        Friend Sub New(owner As PivotGridControl)
            _owner = owner
        End Sub
        Public Overloads Function Add(fieldName As String, area As PivotArea) As PivotGridField
            Dim f As New PivotGridField(fieldName, area) With {.Caption = fieldName,
                .AreaIndex = Items.Where(Function(x) x.Area = area).Count()}
            Add(f)
            Return f
        End Function
        Protected Overrides Sub InsertItem(index As Integer, item As PivotGridField)
            item.PivotGrid = _owner
            MyBase.InsertItem(index, item)
            _owner.RefreshData()
        End Sub
        Protected Overrides Sub RemoveItem(index As Integer)
            MyBase.RemoveItem(index)
            _owner.RefreshData()
        End Sub
        Protected Overrides Sub ClearItems()
            MyBase.ClearItems()
            _owner.RefreshData()
        End Sub
        Default Public Overloads ReadOnly Property Item(fieldName As String) As PivotGridField
            Get
                Return Items.FirstOrDefault(Function(f) f.FieldName = fieldName)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Only ShowRowGrandTotals, ShowColumnGrandTotals and ShowColumnHeaders are read by this stub's
    ''' RefreshData and Signature. The other options are stored without effect, unlike DevExpress,
    ''' where they change what the grid shows.
    ''' </summary>
    Public Class PivotGridOptionsView
        Public Property ShowFilterHeaders As Boolean = True
        Public Property ShowFilterSeparatorBar As Boolean = True
        Public Property ShowDataHeaders As Boolean = True
        Public Property ShowColumnHeaders As Boolean = True
        Public Property ShowRowHeaders As Boolean = True
        Public Property ShowRowTotals As Boolean = True
        Public Property ShowRowGrandTotals As Boolean = True
        Public Property ShowRowGrandTotalHeader As Boolean = True
        Public Property ShowColumnTotals As Boolean = True
        Public Property ShowColumnGrandTotals As Boolean = True
        Public Property ShowColumnGrandTotalHeader As Boolean = True
        Public Property ShowHorzLines As Boolean = True
        Public Property ShowVertLines As Boolean = True
        Public Property RowTotalsLocation As PivotRowTotalsLocation = PivotRowTotalsLocation.Far
    End Class
    ''' <summary>
    ''' HorizontalScrolling, the layout options, the customization form options and BorderStyle are
    ''' plain stored values in this stub. Nothing reads them, unlike DevExpress, where they affect
    ''' scrolling, what a saved layout holds and the customization form.
    ''' </summary>
    Public Class PivotGridOptionsBehavior
        Public Property HorizontalScrolling As PivotGridScrolling
    End Class
    Public Class PivotGridOptionsLayoutColumns
        Public Property StoreAllOptions As Boolean
    End Class
    Public Class PivotGridOptionsLayout
        Public Property StoreAppearance As Boolean
        Public ReadOnly Property Columns As New PivotGridOptionsLayoutColumns
    End Class
    Public Class PivotGridOptionsCustomization
        Public Property CustomizationFormStyle As Customization.CustomizationFormStyle
        Public Property CustomizationFormLayout As Customization.CustomizationFormLayout
    End Class

    ''' <summary>One row of a drill-down source: values by field index (the pivot's Fields order) or by column name.</summary>
    Public Class PivotDrillDownDataRow
        Private ReadOnly _row As DataRow, _pivot As PivotGridControl
        Friend Sub New(row As DataRow, pivot As PivotGridControl)
            _row = row : _pivot = pivot
        End Sub
        Default Public ReadOnly Property Item(index As Integer) As Object
            Get
                If index < _pivot.Fields.Count AndAlso _row.Table.Columns.Contains(_pivot.Fields(index).FieldName) Then Return Item(_pivot.Fields(index).FieldName)
                Return If(index < _row.Table.Columns.Count, _row(index), Nothing)
            End Get
        End Property
        Default Public ReadOnly Property Item(fieldName As String) As Object
            Get
                Dim v = _row(fieldName)
                Return If(IsDBNull(v), Nothing, v)
            End Get
        End Property
    End Class

    ''' <summary>The source rows behind a pivot cell or value; binds as a table.</summary>
    Public Class PivotDrillDownDataSource
        Implements IListSource
        Private ReadOnly _rows As List(Of DataRow), _pivot As PivotGridControl, _schema As DataTable
        Friend Sub New(rows As IEnumerable(Of DataRow), schema As DataTable, pivot As PivotGridControl)
            _rows = rows.ToList() : _schema = schema : _pivot = pivot
        End Sub
        Public ReadOnly Property RowCount As Integer
            Get
                Return _rows.Count
            End Get
        End Property
        Default Public ReadOnly Property Item(index As Integer) As PivotDrillDownDataRow
            Get
                Return New PivotDrillDownDataRow(_rows(index), _pivot)
            End Get
        End Property
        Public ReadOnly Property ContainsListCollection As Boolean Implements IListSource.ContainsListCollection
            Get
                Return False
            End Get
        End Property
        Public Function GetList() As IList Implements IListSource.GetList
            Dim t = If(_schema Is Nothing, New DataTable, _schema.Clone())
            For Each r In _rows
                t.ImportRow(r)
            Next
            Return t.DefaultView
        End Function
    End Class

    Public Class PivotCellEventArgs
        Inherits EventArgs
        Friend Rows As List(Of DataRow)
        Public Property DataField As PivotGridField
        Public Property RowField As PivotGridField
        Public Property ColumnField As PivotGridField
        Public Property ColumnIndex As Integer
        Public Property RowIndex As Integer
        Public Property Value As Object
        Public Function CreateDrillDownDataSource() As PivotDrillDownDataSource
            Return New PivotDrillDownDataSource(Rows, DataField?.PivotGrid?.SourceTable, DataField?.PivotGrid)
        End Function
    End Class
    Public Class PivotCellValueEventArgs
        Inherits PivotCellEventArgs
    End Class
    Public Delegate Sub PivotCellEventHandler(sender As Object, e As PivotCellEventArgs)
    Public Delegate Sub PivotCellValueEventHandler(sender As Object, e As PivotCellValueEventArgs)

    Public Class PivotFieldValueHitInfo
        Friend Rows As List(Of DataRow)
        Public Property Field As PivotGridField
        Public Property DataField As PivotGridField
        Public Property Value As Object
        Public Function CreateDrillDownDataSource() As PivotDrillDownDataSource
            Return New PivotDrillDownDataSource(Rows, Field?.PivotGrid?.SourceTable, Field?.PivotGrid)
        End Function
    End Class

    Public Class PivotGridHitInfo
        Public Property HitTest As PivotGridHitTest
        Public Property HitPoint As Point
        Public Property CellInfo As PivotCellEventArgs
        Public Property ValueInfo As PivotFieldValueHitInfo
    End Class

    Public Class PopupMenuShowingEventArgs
        Inherits EventArgs
        ''' <summary>The menu to fill (a DevExpress.Utils.Menu.DXSubMenuItem).</summary>
        Public Property Menu As Object
        Public Property MenuType As PivotGridMenuType
        Public Property Field As PivotGridField
        Public Property HitInfo As PivotGridHitInfo
        Public Property Allow As Boolean = True
    End Class
    Public Delegate Sub PopupMenuShowingEventHandler(sender As Object, e As PopupMenuShowingEventArgs)

    ''' <summary>Pivot table over a DataTable or list: rows and columns grouped by the row/column fields, cells summarised.</summary>
    Partial Public Class PivotGridControl
        Inherits Control
        Implements ISupportInitialize, XtraPrinting.IPrintable

        Friend ReadOnly Grid As New DataGridView With {.Dock = DockStyle.Fill, .ReadOnly = True, .AllowUserToAddRows = False,
            .AllowUserToDeleteRows = False, .RowHeadersVisible = False, .SelectionMode = DataGridViewSelectionMode.CellSelect,
            .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells, .BackgroundColor = SystemColors.Window}
        Private _dataSource As Object, _updating As Integer, _sig As String
        Friend SourceTable As DataTable
        Private _rowF As New List(Of PivotGridField), _colF As New List(Of PivotGridField), _dataF As New List(Of PivotGridField)
        Private ReadOnly _rowKeys As New List(Of Object()), _colKeys As New List(Of Object())
        ''' <summary>Per data column: index into _colKeys (-1 = grand total) and its data field.</summary>
        Private ReadOnly _cellCols As New List(Of KeyValuePair(Of Integer, PivotGridField))

        Public Event CustomCellValue As PivotCellValueEventHandler
        Public Event CellDoubleClick As PivotCellEventHandler
        Public Event PopupMenuShowing As PopupMenuShowingEventHandler

        Public Sub New()
            Fields = New PivotGridFieldCollection(Me)
            Controls.Add(Grid)
            AddHandler Grid.MouseUp, Sub(s, e)
                                         OnMouseUp(e)
                                         If e.Button = MouseButtons.Right Then ShowMenu(e.Location)
                                     End Sub
            AddHandler Grid.MouseDown, Sub(s, e) OnMouseDown(e)
            AddHandler Grid.MouseClick, Sub(s, e) OnMouseClick(e)
            AddHandler Grid.MouseDoubleClick, Sub(s, e) OnMouseDoubleClick(e)
            AddHandler Grid.CellDoubleClick, Sub(s, e)
                                                 Dim c = If(e.RowIndex >= 0 AndAlso e.ColumnIndex >= 0, TryCast(Grid(e.ColumnIndex, e.RowIndex).Tag, PivotCellEventArgs), Nothing)
                                                 If c IsNot Nothing Then RaiseEvent CellDoubleClick(Me, c)
                                             End Sub
            ' In this stub, changing a field's properties sends no notice to the control. The
            ' table is rebuilt on the grid's next paint once Signature no longer matches the one
            ' RefreshData saved, and it is rebuilt through BeginInvoke rather than during the
            ' paint. DevExpress updates the grid when a field property changes.
            AddHandler Grid.Paint, Sub() If _updating = 0 AndAlso Signature() <> _sig Then BeginInvoke(New MethodInvoker(AddressOf RefreshData))
        End Sub

        ''' <summary>What the shown table depends on: fields (area, order, summary...) and totals options, to redraw after a change.</summary>
        Private Function Signature() As String
            Return String.Join(";", Fields.Select(Function(f) String.Join(",", f.FieldName, f.Caption, f.Area, f.AreaIndex, f.Visible, f.SummaryType, f.Collapsed))) &
                OptionsView.ShowRowGrandTotals & OptionsView.ShowColumnGrandTotals & OptionsView.ShowColumnHeaders
        End Function

        Public ReadOnly Property Fields As PivotGridFieldCollection
        Public ReadOnly Property OptionsView As New PivotGridOptionsView
        Public ReadOnly Property OptionsBehavior As New PivotGridOptionsBehavior
        Public ReadOnly Property OptionsLayout As New PivotGridOptionsLayout
        Public ReadOnly Property OptionsCustomization As New PivotGridOptionsCustomization
        Public Property BorderStyle As XtraEditors.Controls.BorderStyles

        Public Property DataSource As Object
            Get
                Return _dataSource
            End Get
            Set(value As Object)
                _dataSource = value
                RefreshData()
            End Set
        End Property

        ''' <summary>One filter-area field per column of the data source.</summary>
        Public Sub RetrieveFields()
            BeginUpdate()
            Fields.Clear()
            Dim t = VizData.ToTable(_dataSource)
            If t IsNot Nothing Then
                For Each c As DataColumn In t.Columns
                    Fields.Add(c.ColumnName, PivotArea.FilterArea)
                Next
            End If
            EndUpdate()
        End Sub

        Public Function GetFieldList() As String()
            Dim t = VizData.ToTable(_dataSource)
            Return If(t Is Nothing, New String() {}, (From c As DataColumn In t.Columns Select c.ColumnName).ToArray())
        End Function

        Public Sub BeginUpdate()
            _updating += 1
        End Sub
        Public Sub EndUpdate()
            _updating = Math.Max(0, _updating - 1)
            RefreshData()
        End Sub

        ''' <summary>The value of a column field at a cell column index, or of a row field at a row index.</summary>
        Public Function GetFieldValue(field As PivotGridField, index As Integer) As Object
            Dim p = _colF.IndexOf(field)
            If p >= 0 Then
                If index < 0 OrElse index >= _cellCols.Count OrElse _cellCols(index).Key < 0 Then Return Nothing
                Dim k = _colKeys(_cellCols(index).Key)
                Return If(p < k.Length, k(p), Nothing)
            End If
            p = _rowF.IndexOf(field)
            If p < 0 OrElse index < 0 OrElse index >= _rowKeys.Count Then Return Nothing
            Return If(p < _rowKeys(index).Length, _rowKeys(index)(p), Nothing)
        End Function

        Public Function CalcHitInfo(pt As Point) As PivotGridHitInfo
            Dim r As New PivotGridHitInfo With {.HitPoint = pt}
            Dim h = Grid.HitTest(pt.X - Grid.Left, pt.Y - Grid.Top)
            If h.ColumnIndex < 0 Then Return r
            Dim nRow = _rowF.Count
            If h.Type = DataGridViewHitTestType.Cell Then
                Dim c = TryCast(Grid(h.ColumnIndex, h.RowIndex).Tag, PivotCellEventArgs)
                If c IsNot Nothing Then
                    r.HitTest = PivotGridHitTest.Cell : r.CellInfo = c
                ElseIf h.ColumnIndex < nRow AndAlso h.RowIndex < _rowKeys.Count Then
                    Dim key = _rowKeys(h.RowIndex)
                    r.HitTest = PivotGridHitTest.Value
                    r.ValueInfo = ValueInfo(_rowF(h.ColumnIndex), If(h.ColumnIndex < key.Length, key(h.ColumnIndex), Nothing),
                        Function(row) Matches(row, _rowF, key, h.ColumnIndex + 1))
                End If
            ElseIf h.Type = DataGridViewHitTestType.ColumnHeader AndAlso h.ColumnIndex >= nRow AndAlso h.ColumnIndex - nRow < _cellCols.Count Then
                Dim cc = _cellCols(h.ColumnIndex - nRow)
                If cc.Key >= 0 AndAlso _colF.Count > 0 Then
                    Dim key = _colKeys(cc.Key)
                    r.HitTest = PivotGridHitTest.Value
                    r.ValueInfo = ValueInfo(_colF(key.Length - 1), key.LastOrDefault(), Function(row) Matches(row, _colF, key, key.Length))
                    r.ValueInfo.DataField = If(cc.Value, r.ValueInfo.Field)
                End If
            ElseIf h.Type = DataGridViewHitTestType.ColumnHeader Then
                r.HitTest = PivotGridHitTest.HeadersArea
            End If
            Return r
        End Function

        Private Function ValueInfo(f As PivotGridField, v As Object, pred As Func(Of DataRow, Boolean)) As PivotFieldValueHitInfo
            Return New PivotFieldValueHitInfo With {.Field = f, .DataField = If(_dataF.FirstOrDefault(), f), .Value = v,
                .Rows = SourceTable.Rows.Cast(Of DataRow).Where(pred).ToList()}
        End Function

        Private Shared Function KeyOf(row As DataRow, fs As List(Of PivotGridField)) As Object()
            Return (From f In fs Select If(IsDBNull(row(f.FieldName)), Nothing, row(f.FieldName))).ToArray()
        End Function
        Private Shared Function Matches(row As DataRow, fs As List(Of PivotGridField), key As Object(), n As Integer) As Boolean
            For i = 0 To Math.Min(n, key.Length) - 1
                If Not Object.Equals(If(IsDBNull(row(fs(i).FieldName)), Nothing, row(fs(i).FieldName)), key(i)) Then Return False
            Next
            Return True
        End Function
        Private Shared Function Summary(rows As IEnumerable(Of DataRow), f As PivotGridField) As Object
            Dim vals = (From r In rows Where Not IsDBNull(r(f.FieldName)) Select r(f.FieldName)).ToList()
            If f.SummaryType = PivotSummaryType.Count Then Return vals.Count
            If vals.Count = 0 Then Return Nothing
            Dim nums = vals.Select(Function(v) VizData.ToNumber(v))
            Select Case f.SummaryType
                Case PivotSummaryType.Min : Return nums.Min()
                Case PivotSummaryType.Max : Return nums.Max()
                Case PivotSummaryType.Average : Return nums.Average()
                Case Else : Return nums.Sum()
            End Select
        End Function

        ''' <summary>Regroups the source rows and shows the pivot table again.</summary>
        Public Sub RefreshData()
            ' Filter-area fields take no part here: this stub groups only by row and column fields
            ' and never filters the source rows, unlike DevExpress, where filter-area fields let
            ' the user restrict the data.
            If _updating > 0 Then Return
            _sig = Signature()
            Grid.Columns.Clear()
            _rowKeys.Clear() : _colKeys.Clear() : _cellCols.Clear()
            SourceTable = VizData.ToTable(_dataSource)
            If SourceTable Is Nothing Then Return
            Dim t = SourceTable
            Dim byArea = Function(a As PivotArea) Fields.Where(Function(f) f.Visible AndAlso f.Area = a AndAlso t.Columns.Contains(f.FieldName)).OrderBy(Function(f) f.AreaIndex).ToList()
            Dim cut = Function(l As List(Of PivotGridField))
                          Dim i = l.FindIndex(Function(f) f.Collapsed)
                          Return If(i < 0, l, l.Take(i + 1).ToList())
                      End Function
            _rowF = cut(byArea(PivotArea.RowArea)) : _colF = cut(byArea(PivotArea.ColumnArea)) : _dataF = byArea(PivotArea.DataArea)
            If _rowF.Count + _colF.Count + _dataF.Count = 0 Then
                ' Nothing placed yet: the fields are shown as headers, whose menu moves them to an area.
                For Each f In Fields.Where(Function(x) x.Visible AndAlso t.Columns.Contains(x.FieldName))
                    Grid.Columns(Grid.Columns.Add(f.FieldName, f.ToString())).Tag = f
                Next
                Return
            End If
            Dim rows = t.Rows.Cast(Of DataRow).ToList()
            Dim cmp = Comparer(Of Object).Default
            Dim keyCmp = Function(a As Object(), b As Object()) As Integer
                             For i = 0 To Math.Min(a.Length, b.Length) - 1
                                 Dim c = If(a(i) Is Nothing, If(b(i) Is Nothing, 0, -1), If(b(i) Is Nothing, 1, If(a(i).GetType() Is b(i).GetType(), cmp.Compare(a(i), b(i)), String.Compare(a(i).ToString(), b(i).ToString()))))
                                 If c <> 0 Then Return c
                             Next
                             Return 0
                         End Function
            Dim distinct = Function(fs As List(Of PivotGridField)) As List(Of Object())
                               Dim l As New List(Of Object())
                               For Each r In rows
                                   Dim k = KeyOf(r, fs)
                                   If Not l.Any(Function(x) keyCmp(x, k) = 0) Then l.Add(k)
                               Next
                               l.Sort(Function(a, b) keyCmp(a, b))
                               Return l
                           End Function
            _rowKeys.AddRange(distinct(_rowF)) : _colKeys.AddRange(distinct(_colF))
            For Each f In _rowF
                Grid.Columns(Grid.Columns.Add(f.FieldName, f.ToString())).Tag = f
            Next
            ' With no data field, each column key still gets one column whose data field is
            ' Nothing. Its cells are skipped below and stay empty, so in this stub only the row
            ' and column values appear.
            Dim dataFs = If(_dataF.Count = 0, New List(Of PivotGridField) From {Nothing}, _dataF)
            For ck = 0 To _colKeys.Count - 1
                For Each df In dataFs
                    Dim head = String.Join(" | ", _colKeys(ck).Select(Function(v) If(v, "").ToString()))
                    If _dataF.Count > 1 OrElse head = "" Then head = Trim(head & " " & df?.ToString())
                    _cellCols.Add(New KeyValuePair(Of Integer, PivotGridField)(ck, df))
                    Grid.Columns(Grid.Columns.Add("c" & _cellCols.Count, head)).Tag = df
                Next
            Next
            If _colF.Count > 0 AndAlso OptionsView.ShowColumnGrandTotals Then
                For Each df In dataFs
                    _cellCols.Add(New KeyValuePair(Of Integer, PivotGridField)(-1, df))
                    Grid.Columns(Grid.Columns.Add("c" & _cellCols.Count, Trim("Grand Total " & If(_dataF.Count > 1, df?.ToString(), "")))).Tag = df
                Next
            End If
            Dim nRows = _rowKeys.Count + If(_rowF.Count > 0 AndAlso OptionsView.ShowRowGrandTotals, 1, 0)
            For ri = 0 To nRows - 1
                Dim rk = If(ri < _rowKeys.Count, _rowKeys(ri), New Object() {})
                Dim gi = Grid.Rows.Add()
                For i = 0 To _rowF.Count - 1
                    Grid(i, gi).Value = If(ri < _rowKeys.Count, rk(i), If(i = 0, "Grand Total", Nothing))
                Next
                Dim inRow = rows.Where(Function(r) Matches(r, _rowF, rk, rk.Length)).ToList()
                For ci = 0 To _cellCols.Count - 1
                    Dim cc = _cellCols(ci)
                    If cc.Value Is Nothing Then Continue For
                    Dim ck = If(cc.Key < 0, New Object() {}, _colKeys(cc.Key))
                    Dim cellRows = inRow.Where(Function(r) Matches(r, _colF, ck, ck.Length)).ToList()
                    Dim e As New PivotCellValueEventArgs With {.Rows = cellRows, .DataField = cc.Value, .RowIndex = ri, .ColumnIndex = ci,
                        .RowField = If(ri < _rowKeys.Count, _rowF.LastOrDefault(), Nothing), .ColumnField = If(cc.Key >= 0, _colF.LastOrDefault(), Nothing),
                        .Value = Summary(cellRows, cc.Value)}
                    RaiseEvent CustomCellValue(Me, e)
                    Dim cell = Grid(_rowF.Count + ci, gi)
                    cell.Value = e.Value : cell.Tag = e
                Next
            Next
            Grid.ColumnHeadersVisible = OptionsView.ShowColumnHeaders OrElse _colF.Count > 0
        End Sub

#Region "Layout"
        Private Function LayoutXml() As XElement
            Return New XElement("PivotGridLayout", From f In Fields Select New XElement("Field",
                New XAttribute("FieldName", f.FieldName), New XAttribute("Caption", f.Caption), New XAttribute("Name", f.Name),
                New XAttribute("Area", f.Area), New XAttribute("AreaIndex", f.AreaIndex), New XAttribute("Visible", f.Visible),
                New XAttribute("SummaryType", f.SummaryType), New XAttribute("TotalsVisibility", f.TotalsVisibility),
                New XAttribute("FormatString", f.CellFormat.FormatString), New XAttribute("Collapsed", f.Collapsed)))
        End Function
        Private Sub ApplyLayout(x As XElement)
            BeginUpdate()
            Fields.Clear()
            For Each e In x.Elements("Field")
                Fields.Add(New PivotGridField(e.@FieldName, [Enum].Parse(GetType(PivotArea), e.@Area)) With {.Caption = e.@Caption,
                    .Name = If(e.@Name, ""), .AreaIndex = CInt(e.@AreaIndex), .Visible = CBool(e.@Visible), .Collapsed = e.@Collapsed = "true",
                    .SummaryType = [Enum].Parse(GetType(PivotSummaryType), e.@SummaryType),
                    .TotalsVisibility = [Enum].Parse(GetType(PivotTotalsVisibility), If(e.@TotalsVisibility, "AutomaticTotals"))})
                Fields.Last().CellFormat.FormatString = If(e.@FormatString, "")
            Next
            EndUpdate()
        End Sub
        Private Shared Function ReadXml(s As Stream) As XElement
            Return XElement.Parse(New StreamReader(s).ReadToEnd().Trim(ChrW(&HFEFF), ChrW(0)))
        End Function
        Private Shared Sub WriteText(s As Stream, text As String)
            Dim b = New Text.UTF8Encoding(False).GetBytes(text)
            s.Write(b, 0, b.Length)
        End Sub

        ''' <summary>Writes the fields (name, caption, area, order, summary) as XML; options are kept by the caller.</summary>
        Public Sub SaveLayoutToStream(stream As Stream, Optional options As Object = Nothing)
            WriteText(stream, LayoutXml().ToString())
        End Sub
        ''' <summary>
        ''' RestoreLayoutFromStream reads the whole stream and strips a leading byte-order mark and
        ''' NUL characters before parsing. It replaces every field, so fields that are absent from
        ''' the XML are removed.
        ''' </summary>
        Public Sub RestoreLayoutFromStream(stream As Stream, Optional options As Object = Nothing)
            ApplyLayout(ReadXml(stream))
        End Sub
        Public Sub SaveLayoutToXml(path As String)
            LayoutXml().Save(path)
        End Sub
        Public Sub RestoreLayoutFromXml(path As String)
            ApplyLayout(XElement.Load(path))
        End Sub
        Public Sub SaveLayoutToRegistry(path As String)
            Using k = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\" & path)
                k.SetValue("Layout", LayoutXml().ToString())
            End Using
        End Sub
        Public Sub RestoreLayoutFromRegistry(path As String)
            Using k = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\" & path)
                If k IsNot Nothing AndAlso k.GetValue("Layout") IsNot Nothing Then ApplyLayout(XElement.Parse(CStr(k.GetValue("Layout"))))
            End Using
        End Sub

        ''' <summary>The collapsed state: the names of the fields whose values are collapsed, one a line.</summary>
        Public Sub SaveCollapsedStateToStream(stream As Stream)
            WriteText(stream, String.Join(vbLf, Fields.Where(Function(f) f.Collapsed).Select(Function(f) f.FieldName)))
        End Sub
        Public Sub LoadCollapsedStateFromStream(stream As Stream)
            Dim names = New StreamReader(stream).ReadToEnd().Split({vbLf}, StringSplitOptions.RemoveEmptyEntries)
            For Each f In Fields
                f.Collapsed = names.Contains(f.FieldName)
            Next
            RefreshData()
        End Sub
        Public Sub SaveCollapsedStateToFile(path As String)
            Using s = File.Create(path)
                SaveCollapsedStateToStream(s)
            End Using
        End Sub
        Public Sub LoadCollapsedStateFromFile(path As String)
            If Not File.Exists(path) Then Return
            Using s = File.OpenRead(path)
                LoadCollapsedStateFromStream(s)
            End Using
        End Sub
#End Region

        ''' <summary>Argument / series / value points of the shown cells (only the selected ones when asked), for a chart.</summary>
        Friend Function ChartPoints(selectionOnly As Boolean, withEmpty As Boolean) As List(Of Tuple(Of String, String, Double))
            Dim l As New List(Of Tuple(Of String, String, Double))
            Dim cells = If(selectionOnly AndAlso Grid.SelectedCells.Count > 1, Grid.SelectedCells.Cast(Of DataGridViewCell),
                           Grid.Rows.Cast(Of DataGridViewRow).SelectMany(Function(r) r.Cells.Cast(Of DataGridViewCell)))
            For Each c In cells
                Dim e = TryCast(c.Tag, PivotCellEventArgs)
                If e Is Nothing OrElse e.RowIndex >= _rowKeys.Count OrElse _cellCols(e.ColumnIndex).Key < 0 Then Continue For
                If e.Value Is Nothing AndAlso Not withEmpty Then Continue For
                l.Add(Tuple.Create(String.Join(" | ", _rowKeys(e.RowIndex)), CStr(Grid.Columns(c.ColumnIndex).HeaderText), VizData.ToNumber(e.Value)))
            Next
            Return l
        End Function

        ''' <summary>The header menu (field areas, hidden fields) and the field value menu, filled further by PopupMenuShowing.</summary>
        Private Sub ShowMenu(pt As Point)
            Dim h = Grid.HitTest(pt.X, pt.Y), f As PivotGridField = Nothing
            Dim type = If(h.Type = DataGridViewHitTestType.ColumnHeader, PivotGridMenuType.Header, PivotGridMenuType.FieldValue)
            If h.ColumnIndex >= 0 AndAlso (h.ColumnIndex < _rowF.Count OrElse h.Type = DataGridViewHitTestType.ColumnHeader) Then f = TryCast(Grid.Columns(h.ColumnIndex).Tag, PivotGridField)
            If f Is Nothing OrElse (h.Type <> DataGridViewHitTestType.ColumnHeader AndAlso h.Type <> DataGridViewHitTestType.Cell) Then Return
            Dim menu As New Utils.Menu.DXPopupMenu
            If type = PivotGridMenuType.Header Then
                For Each a In {PivotArea.RowArea, PivotArea.ColumnArea, PivotArea.DataArea, PivotArea.FilterArea}
                    Dim area = a
                    If f.Area <> a Then menu.Items.Add(New Utils.Menu.DXMenuItem("Move to " & a.ToString().Replace("Area", " Area"), Sub() MoveField(f, area)))
                Next
                Dim hidden As New Utils.Menu.DXSubMenuItem("Show Field") With {.BeginGroup = True}
                For Each x In Fields.Where(Function(y) y.Area = PivotArea.FilterArea OrElse Not y.Visible)
                    Dim fx = x
                    hidden.Items.Add(New Utils.Menu.DXMenuItem(x.ToString(), Sub() MoveField(fx, PivotArea.RowArea)))
                Next
                If hidden.Items.Count > 0 Then menu.Items.Add(hidden)
            End If
            Dim e As New PopupMenuShowingEventArgs With {.Menu = menu, .MenuType = type, .Field = f, .HitInfo = CalcHitInfo(pt)}
            RaiseEvent PopupMenuShowing(Me, e)
            If e.Allow AndAlso menu.Items.Count > 0 Then menu.ShowPopup(Me, pt)
        End Sub

        Private Sub MoveField(f As PivotGridField, area As PivotArea)
            f.AreaIndex = Fields.Where(Function(x) x.Area = area).Select(Function(x) x.AreaIndex + 1).DefaultIfEmpty(0).Max()
            f.Area = area : f.Visible = True
            RefreshData()
        End Sub

        ''' <summary>The shown table as tab-separated lines: the header, then each row.</summary>
        Public Function GetPrintLines() As List(Of String) Implements XtraPrinting.IPrintable.GetPrintLines
            Dim l As New List(Of String) From {String.Join(vbTab, Grid.Columns.Cast(Of DataGridViewColumn).Select(Function(c) c.HeaderText))}
            l.AddRange(Grid.Rows.Cast(Of DataGridViewRow).Select(Function(r) String.Join(vbTab, r.Cells.Cast(Of DataGridViewCell).Select(Function(c) c.FormattedValue))))
            Return l
        End Function

        ''' <summary>
        ''' BeginInit and EndInit are empty in this stub; use BeginUpdate and EndUpdate to batch
        ''' changes. In DevExpress, BeginInit and EndInit themselves defer updates during
        ''' initialization.
        ''' </summary>
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

End Namespace

Namespace DevExpress.XtraPivotGrid.Customization
    Public Enum CustomizationFormStyle
        Simple
        Excel2007
    End Enum
    Public Enum CustomizationFormLayout
        BottomPanelOnly2by2
    End Enum
End Namespace
