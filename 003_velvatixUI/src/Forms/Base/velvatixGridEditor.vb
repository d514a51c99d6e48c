Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Views.Grid
Imports velvatix.BO
Imports velvatix.BO.Forms
Imports velvatix.UI.Extensions

Namespace Forms

    ''' <summary>
    ''' A grid range of a form (a TableRangeInfo "t_"/"grid_" range): rows in GridView1 with the columns' cell editors,
    ''' editability from the form's editable areas, popup sizes of combo columns, and the select / delete /
    ''' insert-update URL commands of a tabular control.
    ''' </summary>
    Public Class velvatixGrid
        Inherits velvatixEditor
        Implements ITabularControl

        ''' <summary>
        ''' The grid control fills the whole editor and shows its rows through GridView1, which the
        ''' constructor makes its main view; every row handle used below is one of GridView1's
        ''' handles.
        ''' </summary>
        Public ReadOnly GridControl1 As New GridControl With {.Dock = DockStyle.Fill}
        Public ReadOnly GridView1 As New GridView
        Public Property MyGridInfo As TableRangeInfo
        ''' <summary>
        ''' Popup size and layout per combo column, keyed by column field name: SavePopupSettings
        ''' and RestoreSettings fill it, SaveSettings writes it out, and SettingsAfterRestoring
        ''' applies it to each column's editor.
        ''' </summary>
        Private ReadOnly _columnPopups As New Dictionary(Of String, PopupSetting)

        ''' <summary>
        ''' The constructor is private, so grids are made through CreateGrid, which always sets
        ''' MyGridInfo and a name; the three handlers are attached once here, for the grid's
        ''' lifetime.
        ''' </summary>
        Private Sub New()
            GridControl1.MainView = GridView1
            GridView1.OptionsView.ShowGroupPanel = False
            GridView1.OptionsView.ColumnAutoWidth = False
            Controls.Add(GridControl1)
            ' The context menu of the grid is handled by the shared GridExtentions handler rather
            ' than by this class.
            AddHandler GridView1.PopupMenuShowing, AddressOf GridExtentions.GridView_PopupMenuShowing
            AddHandler GridView1.CellValueChanged, AddressOf GridView1_CellValueChanged
            AddHandler GridView1.KeyDown, AddressOf GridView1_KeyDown
        End Sub

        ''' <summary>The grid shows the rows of its range (or list field).</summary>
        Private Sub velvatixGrid_Load(sender As Object, e As EventArgs) Handles Me.Load
            ' The grid binds the range's rows only when no data source was set before loading, so
            ' a source assigned earlier is kept.
            If DataSource Is Nothing AndAlso MyGridInfo IsNot Nothing Then DataSource = MyGridInfo._data
        End Sub

        ''' <summary>
        ''' Set while the form handles a cell change or a new workbook row is read back, so values
        ''' written into bound rows then do not come back in as new submissions.
        ''' </summary>
        Private _reloading As Boolean

        ''' <summary>An edited cell goes to the form (an emptied one is reset to the form's value).</summary>
        Private Sub GridView1_CellValueChanged(sender As Object, e As DevExpress.XtraGrid.Views.Base.CellValueChangedEventArgs)
            Dim form = MyUserForm()
            ' Without a form there is nowhere to send the change; a change raised while _reloading
            ' is set is dropped.
            If form Is Nothing OrElse _reloading OrElse e.Column Is Nothing Then Return
            _reloading = True
            Try
                Dim args As New CellChangedArgs With {.FieldName = e.Column.FieldName, .RowHandle = e.RowHandle, .Value = e.Value}
                ' Convert.ToString turns Nothing and DBNull into an empty string, so a cleared
                ' cell goes to ResetCellValue; "0" or a space is not empty and goes to
                ' SubmitCellValue.
                If Convert.ToString(e.Value) = String.Empty Then
                    form.ResetCellValue(MyGridInfo, Me, args)
                Else
                    form.SubmitCellValue(MyGridInfo, Me, args)
                End If
            Finally
                _reloading = False
            End Try
        End Sub

        ''' <summary>Insert adds a row, Delete deletes the selected rows (while the grid is editable).</summary>
        Private Sub GridView1_KeyDown(sender As Object, e As KeyEventArgs)
            ' Editable is the view's own flag, so a grid made read-only by SettingsAfterRestoring
            ' or by a read-only form ignores Insert and Delete.
            If Not Editable Then Return
            If e.KeyCode = Keys.Insert Then
                AddNewRow()
            ElseIf e.KeyCode = Keys.Delete Then
                ' The form's DeleteRow deletes the selected handles from highest to lowest and
                ' does nothing in a read-only form.
                MyUserForm()?.DeleteRow(MyGridInfo, Me)
            Else
                ' Other keys return before e.Handled is set, so the grid keeps its default
                ' handling of them.
                Return
            End If
            e.Handled = True
        End Sub

        ''' <summary>Adds a row through the form; a workbook form's new sheet row (its sample formulas) is shown in a new grid row.</summary>
        Public Sub AddNewRow()
            Dim form = MyUserForm()
            If form Is Nothing Then Return
            ' The base form adds the row through GridView1.AddNewRow; the steps after this run
            ' only for a workbook form.
            form.AddRow(MyGridInfo, Me)
            Dim xf = TryCast(form, XlsUserForm)
            Dim dt = TryCast(DataSource, DataTable)
            ' A form that is not an XlsUserForm, or a data source that is not a DataTable, ends
            ' here after the form's AddRow.
            If xf Is Nothing OrElse dt Is Nothing Then Return
            _reloading = True
            Try
                ' The appended row is filled from the recalculated workbook: with three rows, the
                ' new one is handle 3 (DataRowCount 4 minus 1) and is read back from its sheet
                ' row.
                dt.Rows.Add(dt.NewRow())
                GridView1.RefreshData()
                xf.GetXLS().Recalc()
                ReloadRowFromXls(xf.GetXLS(), GridView1.DataRowCount - 1)
            Finally
                _reloading = False
            End Try
            ' Marked dirty here because reading the row back runs with _reloading set, so no cell
            ' change reaches the form.
            xf._isDirty = True
        End Sub

        ''' <summary>A grid for the range, named "grd&lt;range&gt;"; Nothing for no info.</summary>
        Public Shared Function CreateGrid(info As TableRangeInfo) As velvatixGrid
            If info Is Nothing Then Return Nothing
            ' The name is "grd" plus the range name, taken through Nz with info.Name() as the
            ' fallback; a range "t_items" gives "grdt_items".
            Dim g As New velvatixGrid With {.MyGridInfo = info, .Name = String.Format("grd{0}", Nz(info._nameRange, info.Name()))}
            Return g
        End Function

        Public Overrides Function GetValueID() As String
            ' This is the key under which UserForm.GetMyEditors lists the grid, and so the editor
            ' name under which its settings are saved and restored; without range info the type
            ' name is used.
            If MyGridInfo IsNot Nothing Then Return Convert.ToString(MyGridInfo._nameRange)
            Return Me.GetType.ToString
        End Function

        ''' <summary>
        ''' A grid has no single value: it reads as empty and a set is ignored, so the form's
        ''' variables list it with an empty string.
        ''' </summary>
        Public Overrides Property Value As String
            Get
                Return String.Empty
            End Get
            Set(value As String)
            End Set
        End Property

        ''' <summary>
        ''' Editability lives on the view, not in the base class field, so setting Editable directly
        ''' switches editing in GridView1.
        ''' </summary>
        Public Overrides Property Editable As Boolean
            Get
                Return GridView1.OptionsBehavior.Editable
            End Get
            Set(value As Boolean)
                GridView1.OptionsBehavior.Editable = value
            End Set
        End Property

        Public Property DataSource As Object
            Get
                Return GridControl1.DataSource
            End Get
            Set(value As Object)
                GridControl1.DataSource = value
            End Set
        End Property

        ''' <summary>Keeps the popup size and layout a combo column's editor had.</summary>
        Public Sub SavePopupSettings(colName As String, w As Integer, h As Integer, layout As String)
            ' The setting is kept even when the column does not exist yet, so
            ' SettingsAfterRestoring can apply it once columns are built.
            _columnPopups(colName) = New PopupSetting With {.Width = w, .Height = h, .Layout = layout}
            Dim p = TryCast(GridView1.Columns(colName)?.ColumnEdit, IGridPopupControl)
            If p IsNot Nothing Then
                p.Width = w
                p.Height = h
                p.Layout = layout
            End If
        End Sub

        Public Overrides Function SaveSettings() As XElement
            ' The base element (id and type) gets a layout child with the view's layout string and
            ' a popups child with one popup per saved column; an empty popup layout is written as
            ' "".
            Dim x = MyBase.SaveSettings()
            x.Add(New XElement("layout", GridView1.SaveLayoutToString()))
            x.Add(New XElement("popups", _columnPopups.Select(Function(kv) New XElement("popup", New XAttribute("col", kv.Key), New XAttribute("w", kv.Value.Width),
                New XAttribute("h", kv.Value.Height), New XAttribute("layout", If(kv.Value.Layout, ""))))))
            Return x
        End Function

        Public Overrides Sub RestoreSettings(ele As XElement)
            If ele Is Nothing Then Return
            Dim lay = ele.Element("layout")?.Value
            If Not String.IsNullOrEmpty(lay) Then GridView1.RestoreLayoutFromString(lay)
            ' Popup settings are only stored here; RenderUserForm calls SettingsAfterRestoring
            ' after RestoreLayout, and that is where they reach the column editors.
            For Each p In ele.Descendants("popup")
                _columnPopups(CStr(p.@col)) = New PopupSetting With {.Width = CInt(p.@w), .Height = CInt(p.@h), .Layout = CStr(p.@layout)}
            Next
        End Sub

        ''' <summary>Sets the columns' editors and editability from the range's column infos and the form's editable areas.</summary>
        Public Overrides Sub SettingsAfterRestoring()
            Dim form = MyUserForm()
            If form IsNot Nothing Then
                ' The grid is editable when the form lists no editable areas or lists this range's
                ' name; with areas {"t_a"} a range "t_b" becomes read-only.
                GridView1.OptionsBehavior.Editable = form._editableAreas Is Nothing OrElse form._editableAreas.Count = 0 OrElse form._editableAreas.Contains(Convert.ToString(MyGridInfo._nameRange))
            End If
            If MyGridInfo Is Nothing Then Return
            ' The column infos are read as Object, so ColumnName, Editable, SampleCellInfo and
            ' ExcelColIdx are resolved at run time.
            For Each fld In CType(MyGridInfo.Columns, IEnumerable)
                Dim colName = Convert.ToString(fld.ColumnName)
                Dim col = GridView1.Columns(colName)
                If col Is Nothing Then Continue For
                col.OptionsColumn.AllowEdit = CBool(fld.Editable)
                col.Tag = fld
                ' The editor comes from the column's sample cell and is registered with the grid
                ' control before a column uses it.
                Dim ri = velvatixEditorFactory.GetRepositoryItem(fld.SampleCellInfo)
                If ri IsNot Nothing Then
                    GridControl1.RepositoryItems.Add(ri)
                    col.ColumnEdit = ri
                    Dim p As PopupSetting = Nothing
                    ' The kept popup size applies only to editors that implement IGridPopupControl
                    ' and only for a column with a saved setting.
                    If TypeOf ri Is IGridPopupControl AndAlso _columnPopups.TryGetValue(colName, p) Then
                        CType(ri, IGridPopupControl).Width = p.Width
                        CType(ri, IGridPopupControl).Height = p.Height
                        CType(ri, IGridPopupControl).Layout = p.Layout
                    End If
                End If
            Next
        End Sub

#Region "Tabular control"
        Public Function RowCount() As Integer Implements ITabularControl.RowCount
            Return GridView1.DataRowCount
        End Function

        ''' <summary>Reads a row back from the workbook (after a recalculation) into the bound table.</summary>
        Public Sub ReloadRowFromXls(pXls As FlexCel.XlsAdapter.XlsFile, RowId As Integer) Implements ITabularControl.ReloadRowFromXls
            ' GetExcelRowIndex maps the grid row to its sheet row; table columns missing from the
            ' bound row are skipped.
            Dim row = GridView1.GetDataRow(RowId)
            If row Is Nothing OrElse MyGridInfo Is Nothing Then Return
            Dim rowInXls = MyGridInfo.GetExcelRowIndex(RowId)
            For Each fld In CType(MyGridInfo.Columns, IEnumerable)
                Dim colName = Convert.ToString(fld.ColumnName)
                If String.IsNullOrEmpty(colName) OrElse Not row.Table.Columns.Contains(colName) Then Continue For
                Dim v = pXls.GetCellValue(CInt(MyGridInfo.SheetIdx), CInt(rowInXls), CInt(fld.ExcelColIdx))
                ' A formula cell gives its calculated result, and an empty cell (Nothing) is
                ' stored as DBNull.
                If TypeOf v Is FlexCel.Core.TFormula Then v = CType(v, FlexCel.Core.TFormula).Result
                row(colName) = If(v, DBNull.Value)
            Next
        End Sub

        Public Function GetSelectedIndices() As List(Of Integer) Implements ITabularControl.GetSelectedIndices
            ' Negative handles, such as group rows, are dropped so callers get data rows only.
            Return GridView1.GetSelectedRows().Where(Function(h) h >= 0).ToList()
        End Function

        Public Function GetRowDictionaryAtIndex(pRowHandle As Integer) As Dictionary(Of String, String) Implements ITabularControl.GetRowDictionaryAtIndex
            Return BOFactory.Obj2Dictionary(GridView1.GetRow(pRowHandle))
        End Function

        Public Sub DeleteRow(pRowHandle As Integer) Implements ITabularControl.DeleteRow
            GridView1.DeleteRow(pRowHandle)
        End Sub

        Public ReadOnly Property IsValid As Boolean Implements ITabularControl.IsValid
            Get
                ' A grid counts as valid only when it is bound to a range info.
                Return MyGridInfo IsNot Nothing
            End Get
        End Property

        ''' <summary>
        ''' Each command starts as a new URLCommand, so none of the three is Nothing.
        ''' </summary>
        Public Property SelectCommand As New URLCommand Implements ITabularControl.SelectCommand
        Public Property DeleteCommand As New URLCommand Implements ITabularControl.DeleteCommand
        Public Property InsertUpdateCommand As New URLCommand Implements ITabularControl.InsertUpdateCommand
#End Region

    End Class

    ''' <summary>The property-grid wrapper of a grid layout item in the form's customization.</summary>
    Public Class velvatixGridLayoutItemProperties
        Inherits DevExpress.XtraLayout.BasePropertyGridObjectWrapper

        Protected ReadOnly Property LayoutItem As velvatixGridLayoutItem
            Get
                ' Nothing when the wrapped object is not a grid layout item, which makes GridView
                ' below Nothing as well.
                Return TryCast(WrappedObject, velvatixGridLayoutItem)
            End Get
        End Property

        ''' <summary>
        ''' Hidden from the property grid; Nothing when the layout item or its editor is missing.
        ''' </summary>
        <System.ComponentModel.Browsable(False)>
        Public ReadOnly Property GridView As GridView
            Get
                Return LayoutItem?.GetEditor()?.GridView1
            End Get
        End Property

        Public Overrides Function Clone() As DevExpress.XtraLayout.BasePropertyGridObjectWrapper
            Return New velvatixGridLayoutItemProperties()
        End Function
    End Class

End Namespace
