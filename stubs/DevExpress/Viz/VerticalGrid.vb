' Stand-in for DevExpress.XtraVerticalGrid: a VGridControl shows its records as columns and its editor rows (Caption,
' FieldName) as rows in a DataGridView, writing edits back; a PropertyGridControl is a WinForms PropertyGrid.
Imports System.ComponentModel

Namespace DevExpress.XtraVerticalGrid.Rows

    Public Class RowProperties
        Public Property Caption As String = ""
        Public Property FieldName As String = ""
        Public Property [ReadOnly] As Boolean
        ''' <summary>The row's editor (a DevExpress.XtraEditors.Repository.RepositoryItem); kept.</summary>
        Public Property RowEdit As Object
    End Class

    Partial Public Class BaseRow
        Public Property Name As String = ""
        Public Property Height As Integer = 20
        Public Property Visible As Boolean = True
        Public ReadOnly Property Properties As New RowProperties
    End Class

    Partial Public Class EditorRow
        Inherits BaseRow
    End Class

    Public Class VGridRows
        Inherits List(Of BaseRow)
        Friend Owner As VGridControl
        Public Overloads Sub AddRange(rows As BaseRow())
            MyBase.AddRange(rows)
            Owner?.RefreshData()
        End Sub
    End Class

End Namespace

Namespace DevExpress.XtraVerticalGrid.Events
    Public Class CellValueChangedEventArgs
        Inherits EventArgs
        Public Property Row As Rows.BaseRow
        Public Property RecordIndex As Integer
        Public Property Value As Object
    End Class
    Public Delegate Sub CellValueChangedEventHandler(sender As Object, e As CellValueChangedEventArgs)
End Namespace

Namespace DevExpress.XtraVerticalGrid

    ''' <summary>
    ''' These option classes only store their flags and nothing here reads them, whereas DevExpress
    ''' applies them to row-header dragging, layout saving, the context menu and glyph skinning.
    ''' </summary>
    Public Class VGridOptionsBehavior
        Public Property DragRowHeaders As Boolean
    End Class
    Public Class VGridOptionsLayout
        Public Property StoreAppearance As Boolean
    End Class
    Public Class VGridOptionsMenu
        Public Property EnableContextMenu As Boolean
    End Class
    Public Class VGridOptionsView
        Public Property AllowGlyphSkinning As Boolean
    End Class

    ''' <summary>Records of the DataSource as columns, one grid row per editor row; check boxes for Boolean fields.</summary>
    Partial Public Class VGridControl
        Inherits Control
        Implements ISupportInitialize

        Private ReadOnly _grid As New DataGridView With {.Dock = DockStyle.Fill, .AllowUserToAddRows = False, .AllowUserToDeleteRows = False,
            .BackgroundColor = SystemColors.Window, .ColumnHeadersVisible = False, .RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.DisableResizing}
        Private _dataSource As Object, _records As New List(Of Object)

        Public Event CellValueChanged As Events.CellValueChangedEventHandler

        Public Sub New()
            Rows = New Rows.VGridRows With {.Owner = Me}
            Controls.Add(_grid)
            AddHandler _grid.CurrentCellDirtyStateChanged, Sub() If TypeOf _grid.CurrentCell Is DataGridViewCheckBoxCell Then _grid.CommitEdit(DataGridViewDataErrorContexts.Commit)
            AddHandler _grid.CellValueChanged, AddressOf GridValueChanged
        End Sub

        Public ReadOnly Property Rows As Rows.VGridRows
        ''' <summary>The grid's editors (DevExpress.XtraEditors.Repository.RepositoryItem); kept.</summary>
        Public ReadOnly Property RepositoryItems As New List(Of Object)
        Public ReadOnly Property OptionsBehavior As New VGridOptionsBehavior
        Public ReadOnly Property OptionsLayout As New VGridOptionsLayout
        Public ReadOnly Property OptionsMenu As New VGridOptionsMenu
        Public ReadOnly Property OptionsView As New VGridOptionsView
        Public Property BorderStyle As XtraEditors.Controls.BorderStyles
        Public Property RecordWidth As Integer = 100
        Public Property RowHeaderWidth As Integer = 100

        Public Property DataSource As Object
            Get
                Return _dataSource
            End Get
            Set(value As Object)
                _dataSource = value
                RefreshData()
            End Set
        End Property

        ''' <summary>Reads the records and their fields again.</summary>
        Public Sub RefreshData()
            _grid.Rows.Clear() : _grid.Columns.Clear()
            Dim list = If(_dataSource Is Nothing, Nothing, TryCast(ListBindingHelper.GetList(_dataSource), IEnumerable))
            _records = If(list Is Nothing, New List(Of Object), list.Cast(Of Object).ToList())
            If _records.Count = 0 Then Return
            _grid.RowHeadersWidth = Math.Max(RowHeaderWidth, 40)
            For i = 0 To _records.Count - 1
                _grid.Columns.Add(New DataGridViewTextBoxColumn With {.Width = RecordWidth, .SortMode = DataGridViewColumnSortMode.NotSortable})
            Next
            For Each r In Me.Rows.Where(Function(x) x.Visible)
                Dim gr As New DataGridViewRow With {.Tag = r, .Height = Math.Max(r.Height, 20), .ReadOnly = r.Properties.ReadOnly}
                gr.HeaderCell.Value = If(r.Properties.Caption = "", r.Properties.FieldName, r.Properties.Caption)
                For Each rec In _records
                    Dim pd = TypeDescriptor.GetProperties(rec)(r.Properties.FieldName)
                    ' The cell kind comes only from the field's type, and the row's RowEdit is
                    ' never consulted; in DevExpress the row's RowEdit decides the editor its
                    ' cells show and edit with.
                    Dim cell As DataGridViewCell = If(pd IsNot Nothing AndAlso pd.PropertyType Is GetType(Boolean), New DataGridViewCheckBoxCell, New DataGridViewTextBoxCell)
                    cell.Value = pd?.GetValue(rec)
                    gr.Cells.Add(cell)
                Next
                _grid.Rows.Add(gr)
                If r.Properties.ReadOnly OrElse _records.Any(Function(x) If(TypeDescriptor.GetProperties(x)(r.Properties.FieldName)?.IsReadOnly, True)) Then gr.ReadOnly = True
            Next
        End Sub

        Private Sub GridValueChanged(sender As Object, e As DataGridViewCellEventArgs)
            If e.RowIndex < 0 OrElse e.ColumnIndex < 0 OrElse e.ColumnIndex >= _records.Count Then Return
            Dim r = CType(_grid.Rows(e.RowIndex).Tag, Rows.BaseRow), rec = _records(e.ColumnIndex)
            Dim pd = TypeDescriptor.GetProperties(rec)(r.Properties.FieldName)
            Dim v = _grid(e.ColumnIndex, e.RowIndex).Value
            If pd Is Nothing OrElse pd.IsReadOnly Then Return
            pd.SetValue(rec, If(v Is Nothing OrElse IsDBNull(v), Nothing, If(pd.Converter.CanConvertFrom(v.GetType()), pd.Converter.ConvertFrom(v), v)))
            RaiseEvent CellValueChanged(Me, New Events.CellValueChangedEventArgs With {.Row = r, .RecordIndex = e.ColumnIndex, .Value = v})
        End Sub

        ''' <summary>
        ''' BeginInit and EndInit do nothing in this stub, so a DataSource or Rows change inside the
        ''' pair refreshes at once; in DevExpress they defer the control's setup until EndInit.
        ''' </summary>
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    ''' <summary>Shows and edits the properties of SelectedObject.</summary>
    Partial Public Class PropertyGridControl
        Inherits PropertyGrid
        Implements ISupportInitialize

        Public Event CellValueChanged As Events.CellValueChangedEventHandler
        Public Property BorderStyle As XtraEditors.Controls.BorderStyles

        Protected Overrides Sub OnPropertyValueChanged(e As PropertyValueChangedEventArgs)
            MyBase.OnPropertyValueChanged(e)
            ' Only Value is filled in, so Row stays Nothing and RecordIndex 0, unlike DevExpress,
            ' whose event args name the row that changed.
            RaiseEvent CellValueChanged(Me, New Events.CellValueChangedEventArgs With {.Value = e.ChangedItem?.Value})
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

End Namespace
