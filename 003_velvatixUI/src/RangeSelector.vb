' Shows a modal dialog where the user picks a From/To code range from a list bound to a grid. The
' shared entry points build the dialog with a list, a prompt and an optional search filter, and
' prefill the two text boxes from the caller's ByRef values. They write _CodeFrom and _CodeTo back
' only when the dialog returns OK. On load the form restores its window position and grid layout
' under the key from GetMyLayoutCode, and it saves both when closing. The OK, Cancel and Refresh
' buttons, and F5, pass Select, Exit and Refresh to RouteCommand.
Imports velvatix.BO
Imports velvatix.Helper
Imports velvatix.UI.Extensions
Imports DevExpress.XtraBars
Partial Public Class RangeSelector
    Public _partName As String = String.Empty
    ''' <summary>
    ''' Second choice for the layout key, used when _layoutCode is empty.
    ''' </summary>
    Public _sourceCode As String = String.Empty
    ''' <summary>
    ''' Text placed in the grid's find panel, both on load and again when the form is shown.
    ''' </summary>
    Private filterCode As String = String.Empty

    Private _prompt As String = String.Empty
    ''' <summary>
    ''' Grid data source; it is cleared when the form closes.
    ''' </summary>
    Public _List As IEnumerable
    Private Sub Form_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyCode
            ' Clicking the button makes F5 run the same handler as Refresh.
            Case Keys.F5
                btnRefresh.PerformClick()
        End Select
    End Sub
    ''' <summary>
    ''' Values the shared entry points copy back to the caller on OK.
    ''' </summary>
    Public _CodeFrom As String = String.Empty
    Public _CodeTo As String = String.Empty
    ''' <summary>
    ''' Chooses which box the next double-click fills; it starts True, so the first double-click
    ''' fills From.
    ''' </summary>
    Private _FillFromTextBox As Boolean = True
    Public ReturnList As List(Of Object)
    ''' <summary>
    ''' When True, closing skips saving the grid layout.
    ''' </summary>
    Private _resetLayout As Boolean

    ''' <summary>
    ''' Highest-priority override for the layout key.
    ''' </summary>
    Protected _layoutCode As String = String.Empty
    ''' <summary>
    ''' Internal regconize code of gridEx Layout, which depends on the _List be
    ''' DataTable, ParName, Nc.Category, sql.GetType.ToClassSchemaName()
    ''' </summary>
    Public Function GetMyLayoutCode() As String
        ' Key order: _layoutCode, then _sourceCode, then the DataTable name, then the first item,
        ' then the list type's schema name.
        If Not String.IsNullOrEmpty(_layoutCode) Then
            Return _layoutCode
        End If
        If Not String.IsNullOrEmpty(_sourceCode) Then
            Return _sourceCode
        End If
        If _List IsNot Nothing AndAlso TypeOf _List Is DataTable Then
            Return CType(_List, DataTable).TableName
        End If
        If _List IsNot Nothing Then
            ' Every branch returns, so only the first item decides the key; for example, a list of
            ' LOOKUPInfo gives the first item's LookupCategory.
            For Each item In _List
                If TypeOf item Is LOOKUPInfo Then
                    Return CType(item, LOOKUPInfo).LookupCategory
                ElseIf TypeOf item Is LA.NCInfo Then 'PLAYBACK: xac dinh Code dua vao ly Nc.Category
                    Return CType(item, LA.NCInfo).Category
                Else
                    Return CStr(item.GetType.ToString)
                End If
            Next
        End If
        ' Reached when the list is not a DataTable and has no items.
        Return _List.GetType.ToClassSchemaName()
    End Function

    
#Region "Create and Decorate"
    ''' <summary>
    ''' Private, so instances are made inside the class, as SelectRangeFromInfoList does.
    ''' </summary>
    Private Sub New(ByVal list As IEnumerable, Optional ByVal prompt As String = "", Optional ByVal filter As String = "")
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.
        Me.KeyPreview = True
        Me.Text = prompt
        Me._List = list
        If Not String.IsNullOrEmpty(filter) Then
            filterCode = filter
        End If
        ' Enter clicks OK and Esc clicks Cancel, so both keys go through the button handlers.
        Me.AcceptButton = Me.btnOK
        Me.CancelButton = Me.btnCancel
        Me.StartPosition = FormStartPosition.CenterParent
    End Sub
    Private Sub RangeSelector_Load(sender As System.Object, e As EventArgs) Handles MyBase.Load
        ' With no list, the form shows without restoring its territory or binding the grid.
        If _List Is Nothing Then Exit Sub
        FormTerritory.RestoreMyTerritory(Me, GetMyLayoutCode())
        Localization.LocalizeUI(ConfirmPanel, "")
        GridEX1.DataSource = _List
        Localization.LocalizeUI(GridEX1, "")
        Try
            Try
                ' If the saved layout cannot be restored, columns are arranged from the server
                ' column set and the selector decoration is applied instead.
                GridView1.RestoreLayout(GetMyLayoutCode)
            Catch ex As Exception
                GridView1.ArrangeMyColumnsWithLayout(GetMyColumnSet)
                GridView1.Decorate_As_InfoSelector()
            End Try
            ' The column set is applied whether or not the restore succeeded.
            GridView1.DecorateMeWithLayout(GetMyColumnSet)

            If Not String.IsNullOrEmpty(filterCode) Then
                GridView1.FindFilterText = filterCode
            End If
            GridView1.Decorate_As_SelectorGrid()
            ' Whole-row multi-select lets SelectionChanged fill both ends of the range.
            GridView1.OptionsSelection.MultiSelect = True
            GridView1.OptionsSelection.MultiSelectMode = DevExpress.XtraGrid.Views.Grid.GridMultiSelectMode.RowSelect
            DecorateIcons()
        Catch ex As Exception
            MsgBox.Confirm("There are problem when open Value Selector.{0} Details error: {0}{1}", vbNewLine, ex.Message)
        End Try
    End Sub

    Private Sub ValueSelector_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        If Not String.IsNullOrEmpty(filterCode) Then
            GridView1.FindFilterText = filterCode
        End If

        ' Repeating the filter and starting the find here makes the search active once the form is
        ' visible.
        GridView1.StartFinding()
    End Sub
    Private Sub DecorateIcons()
        Me.btnOK.Image = Localization.ResImg_DX("action/apply", 16)
        Me.btnCancel.Image = Localization.ResImg_DX("action/cancel", 16)
        Me.btnRefresh.Image = Localization.ResImg_DX("action/refesh", 16)

        Me.Icon = SatResourceProxy.ResIco("Range")
    End Sub
    Private Sub RangeSelector_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        ' Only the normal state is saved, so a maximized or minimized size is not stored.
        If WindowState = FormWindowState.Normal Then
            FormTerritory.SaveMyTerritory(Me, GetMyLayoutCode)
        End If

        If Not _resetLayout Then GridView1.SaveLayout(GetMyLayoutCode)
        _List = Nothing
    End Sub
#End Region

#Region "Static Call"
    ''' <summary>
    ''' A null list returns at once; the ByRef values change only when the dialog returns OK.
    ''' </summary>
    Public Shared Sub SelectRangeFromInfoList(ByVal infoList As IEnumerable, ByRef FromValue As String, ByRef ToValue As String, Optional ByVal prompt As String = "", Optional ByVal filter As String = "")
        If infoList Is Nothing Then Exit Sub

        Dim dlg As New RangeSelector(infoList, prompt, filter)
        Try
            dlg.txtFrom.Text = Nz(FromValue, String.Empty)
            dlg.txtTo.Text = Nz(ToValue, String.Empty)
            If dlg.ShowDialog() = DialogResult.OK Then
                FromValue = dlg._CodeFrom
                ToValue = dlg._CodeTo
            End If
        Finally
            If dlg IsNot Nothing Then
                dlg.Dispose()
            End If
        End Try
    End Sub
    Public Shared Sub SelectValueByKey(ByVal key As String, ByRef valuefrom As String, ByRef valueto As String, Optional ByVal prompt As String = "", Optional ByVal Filter As String = "")
        ' Strips one leading "@", so "@ITEM" and "ITEM" resolve to the same key.
        key = System.Text.RegularExpressions.Regex.Replace(key, "^@", String.Empty)
        Dim v_code As String = BO.LinkSources.GetSourceCodeByKey(key) ' 1 key xem nhu la 1 list

        Dim p As String = prompt
        ' A default prompt is built from the resource format and the source code's resource text.
        If String.IsNullOrEmpty(p) Then
            p = String.Format(SatResourceProxy.ResStr("SelectPromtItem"), SatResourceProxy.ResStr(v_code))
        End If
        ' If the key has no source code, the ad hoc selector is used without a filter; otherwise
        ' SelectRange gets the source code and filter.
        If String.IsNullOrEmpty(v_code) Then
            RangeSelectorAdhoc.SelectValue(valuefrom, valueto, p, String.Empty)
        Else
            SelectRange(v_code, valuefrom, valueto, p, Filter)
        End If
    End Sub
#End Region

#Region "Normal Events"
    Private Sub GridEX1_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GridView1.DoubleClick
        If Me.GridView1.GetFocusedRow Is Nothing Then
            Exit Sub
        End If
        If Me.GridView1.GetFocusedRow IsNot Nothing Then
            If _FillFromTextBox Then
                Me.txtFrom.Text = Me.GridView1.GetFocusedRow.Code
            Else
                Me.txtTo.Text = Me.GridView1.GetFocusedRow.Code
            End If
            ' Double-clicks alternate: row A fills From, row B fills To, and a third double-click
            ' fills From again.
            _FillFromTextBox = Not _FillFromTextBox
        End If

    End Sub
    Private Sub GridEX1_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles GridView1.SelectionChanged
        Dim s_selectedCount As Integer = Me.GridView1.GetSelectedRows.Count
        ' A single selection leaves both boxes unchanged.
        If s_selectedCount <= 1 Then Return
        ' Uses the first and last handles in the returned array; with rows 2, 5 and 7 selected,
        ' From gets row 2 and To gets row 7. Negative handles are skipped.
        Dim minI As Integer = Me.GridView1.GetSelectedRows()(0)
        If minI >= 0 Then
            ' Rows implementing IInfo supply their Code; any other row supplies its ToString text.
            If TypeOf Me.GridView1.GetRow(minI) Is IInfo Then
                Me.txtFrom.Text = CType(Me.GridView1.GetRow(minI), IInfo).Code
            Else
                Me.txtFrom.Text = Me.GridView1.GetRow(minI).ToString
            End If
        End If
        Dim maxI As Integer = Me.GridView1.GetSelectedRows()(s_selectedCount - 1)
        If maxI >= 0 Then
            If TypeOf Me.GridView1.GetRow(maxI) Is IInfo Then
                Me.txtTo.Text = CType(Me.GridView1.GetRow(maxI), IInfo).Code
            Else
                Me.txtTo.Text = Me.GridView1.GetRow(maxI).ToString
            End If
        End If
    End Sub
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        RouteCommand("Select")
    End Sub
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        RouteCommand("Exit")
    End Sub
    Private Sub btnRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRefresh.Click
        RouteCommand("Refresh")
    End Sub
#End Region
    ''' <summary>
    ''' Returns Nothing when the server has no column set for the layout key, when deserializing
    ''' gives Nothing, or when any step throws; otherwise it returns the columns sorted by Position.
    ''' </summary>
    Protected Overridable Function GetMyColumnSet() As GridExCol()
        Dim s_result() As GridExCol = Nothing

        Dim cls As New ColumnSetRepository
        If cls.DataExists(GetMyLayoutCode) Then
            Try
                Dim s_ser As String = cls.GetColumnSetFromServer(GetMyLayoutCode)
                Dim my_data As List(Of GridExCol) = Base64DeSerializer(s_ser)
                If my_data IsNot Nothing Then
                    s_result = my_data.OrderBy(Function(col) col.Position).ToArray
                End If
            Catch ex As Exception
                ' The error is swallowed, so the result stays Nothing.
                Exit Try
            End Try
        End If
        Return s_result
    End Function
End Class
