' A selection dialog that binds any list object to a grid, lets the user pick rows, and hands the
' choice back through public fields. The constructors store the list, layout code and either a
' title or a column set. Load binds the list and restores the saved grid layout, applying the
' column preselection and localization only when that restore throws. OK, Enter or a double-click
' runs Commit, which fills the return fields and sets DialogResult. Closing saves window placement
' and grid layout under the same layout code that Load reads.
Imports System.ComponentModel
Imports velvatix.Helper
Imports velvatix.UI.Extensions



Public Class PreviewDataTable
    Dim _iconID As String = String.Empty
    Public Property IconID() As String
        Get
            Return _iconID
        End Get
        Set(ByVal value As String)
            _iconID = value
        End Set
    End Property
    Dim _listTitle As String = String.Empty
    Public Property ListTitle() As String
        Get
            Return _listTitle
        End Get
        Set(ByVal value As String)
            _listTitle = value
        End Set
    End Property
    ''' <summary>
    ''' The bound data source; when it is Nothing, Load exits before binding or setting the title,
    ''' so the parameterless constructor yields an empty form.
    ''' </summary>
    Protected _list
    ''' <summary>
    ''' Both list constructors overwrite this, so an omitted LayoutCode argument makes it an empty
    ''' string; the "PreviewDefault" value remains only with the parameterless constructor.
    ''' </summary>
    Public _layoutCode As String = "PreviewDefault"
    Public _ShowingColumns As String() = {} ' an chalaou thelei na einai null

    Public _HiddenColumns As String() = {} ' an chalaou thelei na einai null
    ''' <summary>
    ''' Field names whose values make up _ReturnID for a focused DataRowView row.
    ''' </summary>
    Public KeyColumns As String() = {}

    Public _ReturnID As String = String.Empty
    Public _ReturnBO As Object = Nothing

    ''' <summary>
    ''' Filled by Commit only when rows are multi-selected; a DataRowView entry is unwrapped to its
    ''' DataRow.
    ''' </summary>
    Public _ReturnSelectedLine As New List(Of Object)

    Public Sub New(ByVal list As Object, ByVal Optional LayoutCode As String = "", ByVal Optional prompt As String = "")
        MyBase.New()
        InitializeComponent()
        _list = list
        ' The prompt becomes the window title in Load; the column-set constructor leaves the title
        ' empty.
        _listTitle = prompt
        _layoutCode = LayoutCode
    End Sub
    Public Sub New(ByVal list As Object, ShowingColums As String(), ByVal Optional LayoutCode As String = "")
        MyBase.New()
        InitializeComponent()
        _list = list
        _ShowingColumns = ShowingColums
        _layoutCode = LayoutCode
    End Sub
    Friend Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub
    Public _ShowSelector As Boolean = False
    Private Sub Preview_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If (_list Is Nothing) Then Exit Sub
        ' Runs before the early parts of setup, using the same key that the closing handler saves
        ' with SaveMyTerritory.
        Me.RestoreMyTerritory(_layoutCode)

        Me.Text = ListTitle
        If String.IsNullOrEmpty(IconID) = False Then Me.Icon = Helper.SatResourceProxy.ResIco(IconID)
        Me.GridEX1.DataSource = _list
        Me.GridView1.OptionsBehavior.AutoPopulateColumns = False
        Me.WindowState = FormWindowState.Normal

        Try
            Me.GridView1.RestoreLayout(_layoutCode)
        Catch ex As Exception

            ' Column preselection and localization run only on this failure path, so a layout that
            ' restores without error decides the visible columns.
            If Me.DesignMode = False Then       ' αν πέσει στο designer on κλασικό προβλ.
                ShowPreSelectedColumns()
                Localization.LocalizeUI(GridEX1, "")
                Localization.LocalizeUI(ListPanel, "")
            End If
        End Try

        If _ShowSelector = True Then
            Me.GridView1.ShowSelectColumn()

        Else
            Me.GridView1.HideSelectColumn()
        End If

        Me.GridView1.Decorate_As_UCSheet()
        Me.GridView1.Translate()



        Me.GridView1.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.GridView1.OptionsView.ShowIndicator = False

    End Sub
    ''' <summary>
    ''' Hides every grid column and then shows those named in _ShowingColumns in array order, so
    ''' {"Name","Amount"} puts Name at index 0 and Amount at 1. An empty _ShowingColumns leaves the
    ''' columns untouched, and _HiddenColumns is applied last, overriding the show list. Any
    ''' exception is swallowed.
    ''' </summary>
    Private Sub ShowPreSelectedColumns()
        Try

            ' αν περνάς ένα σετ στηλών (δεν το δουλεύω)
            If _ShowingColumns.Length = 0 Then
                Exit Sub
            End If
            ' διαφορετικα κρύψ'τα όλα
            Dim ColumnsDic As New Dictionary(Of String, DevExpress.XtraGrid.Columns.GridColumn)()

            For Each Column As DevExpress.XtraGrid.Columns.GridColumn In Me.GridView1.Columns
                Column.Visible = False
                ' When two columns share a FieldName, only the first is kept for lookup; later
                ' ones stay hidden.
                If ColumnsDic.ContainsKey(Column.FieldName) = False Then ColumnsDic.Add(Column.FieldName, Column)

            Next

            For Each column In _ShowingColumns
                If ColumnsDic.ContainsKey(column) = True Then
                    ColumnsDic(column).Visible = True
                    ColumnsDic(column).VisibleIndex = Array.IndexOf(_ShowingColumns, column)
                    ' Columns whose type name matches "Decimal" get the context's finance amount
                    ' format string.
                    If ColumnsDic(column).ColumnType.ToString().MatchesRegExp("Decimal", True) = True Then
                        ColumnsDic(column).DisplayFormat.FormatString = Context.velvatixContext.FormatStr_FinanceAmount
                        ColumnsDic(column).DisplayFormat.FormatType = DevExpress.Utils.FormatType.Custom
                    End If

                End If
            Next

            For Each column In _HiddenColumns
                If ColumnsDic.ContainsKey(column) = True Then
                    ColumnsDic(column).Visible = False

                End If
            Next
        Catch ex As Exception

        End Try

    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Commit()
    End Sub

    ''' <summary>
    ''' With selected rows it collects every row object; otherwise it takes the focused row. A
    ''' non-DataRowView focused row gives its ToString as the ID and itself as the object. Setting
    ''' DialogResult closes the form when it was shown modally.
    ''' </summary>
    Protected Overridable Sub Commit()
        If Me.GridView1.GetSelectedRows().Count > 0 Then
            For Each i As Integer In GridView1.GetSelectedRows()
                If Me.GridView1.GetRow(i) IsNot Nothing Then
                    If TypeOf GridView1.GetRow(i) Is DataRowView Then
                        _ReturnSelectedLine.Add(DirectCast(GridView1.GetRow(i), DataRowView).Row)
                    Else
                        _ReturnSelectedLine.Add(GridView1.GetRow(i))
                    End If
                End If
            Next
        Else
            If Me.GridView1.GetFocusedRow IsNot Nothing Then
                Dim lRow As Object = Me.GridView1.GetFocusedRow
                If lRow IsNot Nothing Then
                    If TypeOf lRow Is DataRowView Then
                        If KeyColumns.Length = 0 Then
                            ' With no key columns the ID is all of the row's values joined by ":".
                            _ReturnID = String.Join(":", DirectCast(lRow, DataRowView).Row.ItemArray)
                            _ReturnBO = DirectCast(lRow, DataRowView).Row
                        Else
                            Try
                                Dim ColumnCount As Integer = KeyColumns.Length
                                If ColumnCount > 0
                                    _ReturnID = String.Empty
                                    ' Each key is prefixed with ":", e.g. keys {"Code","Year"} on
                                    ' a row with A1 and 2020 build ":A1:2020". Nz substitutes an
                                    ' empty string for a null value; a key that throws stops the
                                    ' loop, keeping only the parts already built.
                                    For i As Integer = 0 To ColumnCount - 1
                                        _ReturnID += ":" & StrUtilities.Nz(DirectCast(lRow, DataRowView).Row(KeyColumns(i)), String.Empty)
                                    Next i
                                End If
                            Catch ex As Exception

                            End Try
                            ' Strips the one leading colon, so ":A1:2020" becomes "A1:2020".
                            _ReturnID = System.Text.RegularExpressions.Regex.Replace(_ReturnID, "^\:", "")
                            _ReturnBO = DirectCast(lRow, DataRowView).Row
                        End If
                    Else
                        _ReturnID = lRow.ToString
                        _ReturnBO = lRow
                    End If
                End If
            End If
        End If
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    Private Sub GridEx1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles GridEX1.DoubleClick
        ' Goes through the button so a double-click follows the same Commit path as OK.
        Me.btnOK.PerformClick()
    End Sub
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
    Private Sub GridEX1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles GridEX1.KeyDown
        Select Case e.KeyCode
            Case Keys.Enter, Keys.Return
                Me.btnOK.PerformClick()
            Case Keys.Escape
                Me.btnCancel.PerformClick()
        End Select
    End Sub
    ''' <summary>
    ''' Escape cancels from anywhere on the form; F5 clears the grid's column filters and logs any
    ''' error rather than throwing.
    ''' </summary>
    Private Sub Form_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyCode
            Case Keys.Escape
                Me.btnCancel.PerformClick()

            Case Keys.F5
                Try
                    GridView1.ClearColumnsFilter()
                Catch ex As Exception
                    Helper.TextLogger.Log(ex)
                End Try

        End Select
    End Sub
    Private _resetLayout As Boolean = False
    Private Sub ValueSelector_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Window placement is saved only in the Normal state, so a maximized or minimized form
        ' keeps its previously stored placement.
        If Me.WindowState = FormWindowState.Normal Then Me.SaveMyTerritory(_layoutCode)
        ' The saved layout is what RestoreLayout reads on the next Load with the same layout code.
        If _resetLayout = False Then Me.GridView1.SaveLayout(_layoutCode)
    End Sub
    Private Sub GridView1_PopupMenuShowing(sender As Object, e As DevExpress.XtraGrid.Views.Grid.PopupMenuShowingEventArgs) Handles GridView1.PopupMenuShowing
        GridExtentions.GridView_PopupMenuShowing(sender, e)
    End Sub

End Class
