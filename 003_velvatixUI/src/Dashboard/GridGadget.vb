' A dashboard gadget that shows a DataTable in a DevExpress grid, stores its view options, layout
' and custom editors in the gadget's settings XML, and turns grid actions into URL commands.
' LoadGadget reads settings only if none are held yet, binds the data, applies the stored layout
' through RenderGadget and then sets which columns can be edited. RefreshGadget only rebinds the
' data. Double-clicks, selection changes and focused-row changes turn row values into a dictionary
' and pass it to PrepareAndRunCommand, while PrepareAndRunCommands runs one command per selected
' row. AssignDataSourceToCmdArgs copies grid rows, marked selected or not, into a command's
' arguments.
Imports System.Xml.Linq
Imports velvatix.Helper
Imports velvatix.BO
Imports velvatix.UI.Extensions
Imports DevExpress.XtraGrid.Views.Grid.ViewInfo
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.Utils
Imports DevExpress.Utils.Menu
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Controls

Namespace Dashboard
Public Class GridGadget
    Inherits UCGadget
    ''' <summary>
    ''' An empty or whitespace id marks the gadget as new and gives it an id from the hash code of a
    ''' fresh Guid; the control Name is "G" plus the id, so id "42" gives "G42".
    ''' </summary>
    Sub New(id As String)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        If String.IsNullOrWhiteSpace(id) Then
            ' GetHashCode returns an Int32 that can be negative, so a new id may start with a
            ' minus sign, giving a name such as "G-123".
            _gadgetID = CStr(Guid.NewGuid.GetHashCode)
            _isNew = True
        Else
            _gadgetID = id
            _isNew = False
        End If
        Name = String.Format("G{0}", _gadgetID)
    End Sub

    Public Overrides Sub LoadGadget()
        Try
            Me.Cursor = Cursors.WaitCursor

            ' Settings already held in memory are kept, so loading again does not re-read them.
            If _settings Is Nothing Then
                ReadGadgetSettingFromRFMSC(Me.GadgetID)
            End If
            GadgetRootPanel.BorderStyle = Me._borderStyle
            Run()

            ' Data is bound before RenderGadget, so the restored layout is applied to the columns
            ' of the bound table.
            LoadDataToGridEx()

            ' If restoring the layout fails, the error is logged, the grid falls back to no border
            ' and a hidden group panel, and loading goes on.
            Try
                RenderGadget()
            Catch ex As Exception
                TextLogger.Log(ex)
                GridView1.BorderStyle = BorderStyles.NoBorder
                GridView1.OptionsView.ShowGroupPanel = False
            End Try
            GridView1.Translate
            ' Runs last because it walks GridView1.Columns as they stand after binding and layout
            ' restore.
            SetupEditableColumns()
        Catch ex As Exception
            TextLogger.Log(ex)
            SendMsg(ex)
        End Try
        ' Placed after the Try block, so the cursor is reset whether loading worked or failed.
        Me.Cursor = Cursors.Arrow
    End Sub

    ''' <summary>
    ''' Rebinds the data and translates again, but does not reapply the stored layout or the
    ''' editable-column setup.
    ''' </summary>
    Public Overrides Sub RefreshGadget()
        Try
            Me.Cursor = Cursors.WaitCursor
            MyBase.RefreshGadget()

            Run()

            LoadDataToGridEx()
            Me.GridView1.Translate
        Catch ex As Exception
            TextLogger.Log(ex)
            SendMsg(ex)
        End Try
        Me.Cursor = Cursors.Arrow
    End Sub

    Protected Overrides Sub RestoreSettingFromXML(xmlStr As String)
        MyBase.RestoreSettingFromXML(xmlStr)
        ' A stored "Default" is turned into "False" before CBool, so it reads as False; a missing
        ' value also falls back to False.
        _showSelector = CBool(Nz(_settings.Descendants(XName.Get("_showSelector", "")).Value, CStr(False)).Replace("Default", "False"))
        Me.GridView1.OptionsView.ShowIndicator = CBool(Nz(_settings.Descendants(XName.Get("ShowIndicator", "")).Value, CStr(False)))

        _splitHorizontal = CBool(Nz(_settings.Descendants(XName.Get("_splitHorizontal", "")).Value, CStr(False)))
        _splitVertical = CBool(Nz(_settings.Descendants(XName.Get("_splitVertical", "")).Value, CStr(False)))

        ' Layout and custom editors are stored compressed, while the editable-column list is
        ' stored as plain text.
        _GridLayout = Compressor.Decompress(Nz(_settings.Descendants(XName.Get("_GridLayout", "")).Value, String.Empty))
        _customEditors = Compressor.Decompress(Nz(_settings.Descendants(XName.Get("_customEditors", "")).Value, String.Empty))
        _editableColumns = Nz(_settings.Descendants(XName.Get("_editableColumns", "")).Value, String.Empty)
    End Sub

    Protected Overrides Function SaveSettingsToXML() As XElement
        Dim xmlToReturn = MyBase.SaveSettingsToXML

        ' Saved from the header checkbox option rather than from _showSelector, so it is True only
        ' when that option is DefaultBoolean.True.
        xmlToReturn.SetElementValue("_showSelector", Me.GridView1.OptionsSelection.ShowCheckBoxSelectorInColumnHeader = DefaultBoolean.True)
        xmlToReturn.SetElementValue("ShowIndicator", Me.GridView1.OptionsView.ShowIndicator)
        xmlToReturn.SetElementValue("_splitHorizontal", _splitHorizontal)
        xmlToReturn.SetElementValue("_splitVertical", _splitVertical)

        ' Refreshes the cached layout from the live view, so the field matches what is saved.
        _GridLayout = GridView1.SaveLayoutToString
        xmlToReturn.SetElementValue("_GridLayout", Compressor.Compress(_GridLayout))
        Dim customEditors As String = Me.GridView1.SaveCustomEditorsToString
        xmlToReturn.SetElementValue("_customEditors", Compressor.Compress(customEditors))
        xmlToReturn.SetElementValue("_editableColumns", _editableColumns)
        Return xmlToReturn
    End Function

    ''' <summary>
    ''' Comma, pipe or semicolon separated field names, or "&lt;All&gt;"; empty means the grid is
    ''' read only.
    ''' </summary>
    Friend _showSelector As Boolean = False
    Friend _editableColumns As String = String.Empty
    Private _GridLayout As String = String.Empty
    Private _customEditors As String = String.Empty

    Friend _splitVertical As Boolean = False
    Friend _splitHorizontal As Boolean = False

    ''' <summary>
    ''' The saved layout is restored first, so the fixed options after it override anything it held;
    ''' adding and deleting rows are always switched off.
    ''' </summary>
    Private Sub RenderGadget()
        GridView1.RestoreLayoutFromString(_GridLayout)
        GridView1.RestoreCustomEditorsFromString(_customEditors)

        GridView1.BorderStyle = BorderStyles.NoBorder
        Me.GridView1.OptionsView.ShowHorizontalLines = DefaultBoolean.True
        Me.GridView1.OptionsView.ShowVerticalLines = DefaultBoolean.True
        Me.GridView1.OptionsMenu.ShowGroupSummaryEditorItem = True
        Me.GridView1.OptionsMenu.ShowGroupSortSummaryItems = True
        Me.GridView1.OptionsBehavior.AllowAddRows = DefaultBoolean.False
        Me.GridView1.OptionsBehavior.AllowDeleteRows = DefaultBoolean.False
        If _showSelector Then
            Me.GridView1.ShowSelectColumn()
        Else
            Me.GridView1.HideSelectColumn()
        End If

        Me.GridControl1.EmbeddedNavigator.TextLocation = DevExpress.XtraEditors.NavigatorButtonsTextLocation.Near
        ' If both split flags are set, the horizontal split wins.
        If _splitHorizontal Then
            Me.GridControl1.SplitHorizontal
        ElseIf _splitVertical Then
            Me.GridControl1.SplitVertial
        End If
    End Sub

    ''' <summary>
    ''' Empty means read only and "&lt;All&gt;" (any case) makes every column editable. Otherwise
    ''' the list "Qty|Price" makes the view editable with only Qty and Price allowing edits. Names
    ''' are matched exactly and case-sensitively against FieldName, untrimmed. A list of separators
    ''' only, such as ",;", leaves nothing, so the grid stays read only.
    ''' </summary>
    Private Sub SetupEditableColumns()
        If String.IsNullOrWhiteSpace(_editableColumns) Then
            GridView1.OptionsBehavior.Editable = False
        ElseIf _editableColumns.Equals("<All>", StringComparison.OrdinalIgnoreCase) Then
            GridView1.OptionsBehavior.Editable = True
        Else
            Dim _list As List(Of String) = _editableColumns.Split(","c, "|"c, ";"c).Where(Function(_name) Not String.IsNullOrWhiteSpace(_name)).ToList()
            If _list.Count > 0 Then
                GridView1.OptionsBehavior.Editable = True
                For Each gc As DevExpress.XtraGrid.Columns.GridColumn In GridView1.Columns
                    If _list.Contains(gc.FieldName) Then
                        gc.OptionsColumn.AllowEdit = True
                    Else
                        gc.OptionsColumn.AllowEdit = False
                    End If
                Next
            Else
                GridView1.OptionsBehavior.Editable = False
            End If
        End If
    End Sub

    Private Sub LoadDataToGridEx()
        Dim _dt As DataTable
        ' The query definition path is used only when there is no template and a query id is set;
        ' otherwise data is read for the gadget's DataRange.
        If String.IsNullOrWhiteSpace(_template) AndAlso Not String.IsNullOrEmpty(Me._qdID) Then
            _dt = ReadQDData()
        Else
            _dt = ReadData(Me.DataRange, False)
        End If

        GridControl1.DataSource = _dt
    End Sub

    ''' <summary>
    ''' A group row at level n takes the header appearance of the nth grouped column.
    ''' </summary>
    Private Sub GridView1_GroupLevelStyle(sender As Object, e As GroupLevelStyleEventArgs) Handles GridView1.GroupLevelStyle
        Dim column = GridView1.GroupedColumns(e.Level)
        If column Is Nothing Then Return
        e.LevelAppearance.Combine(column.AppearanceHeader)
    End Sub

    Private Sub GridView1_PopupMenuShowing(sender As Object, e As PopupMenuShowingEventArgs) Handles GridView1.PopupMenuShowing
        GridExtentions.GridView_PopupMenuShowing(sender, e)
    End Sub

    ''' <summary>
    ''' Does nothing if the grid's data source is not a DataTable. Clone copies only the schema, and
    ''' a "Selector" column is added if it is missing. A range of Y, Selected or 1 copies only
    ''' selected rows, marked "1". N, UnSelected or 0 copies only unselected rows, marked "0". Any
    ''' other value, including none, copies every row and marks each one. The table is named after
    ''' GadgetCode and placed in pArgs._bo.
    ''' </summary>
    Friend Overrides Sub AssignDataSourceToCmdArgs(pArgs As velvatixCmdArgs)
        If pArgs Is Nothing Then
            Return
        End If

        Dim _originalTable As DataTable = TryCast(GridControl1.DataSource, DataTable)
        If _originalTable Is Nothing Then
            Return
        End If

        Dim _dt As DataTable = _originalTable.Clone
        If Not _dt.MyColumns.ContainsKey("Selector") Then
            _dt.Columns.Add(New DataColumn("Selector"))
        End If

        Dim selectorValue = pArgs.GetValueByKey("range", String.Empty)
        If selectorValue.MatchesRegExp("^Y$|^Selected$|^1$", True) Then
            TextLogger.Debug("Select only checked lines from grid")
            Dim selRows = GridView1.GetSelectedRows
            For Each idx In selRows
                ' Negative handles are group rows in a DevExpress grid view and have no data row
                ' to import.
                If idx >= 0 Then
                    Dim nRow = GridView1.GetDataRow(idx)
                    _dt.ImportRow(nRow)
                    _dt.Rows(_dt.Rows.Count - 1)("Selector") = "1"
                End If
            Next
        ElseIf selectorValue.MatchesRegExp("^N$|^UnSelected$|^0$", True) Then
            TextLogger.Debug("Select only unchecked lines from grid")
            ' Data row handles run from 0 to DataRowCount - 1 in view order, so the copied rows
            ' follow the grid's current sort and filter.
            For i = 0 To Me.GridView1.DataRowCount - 1
                If Not GridView1.IsRowSelected(i) Then
                    Dim nRow = GridView1.GetDataRow(i)
                    _dt.ImportRow(nRow)
                    _dt.Rows(_dt.Rows.Count - 1)("Selector") = "0"
                End If
            Next
        Else
            TextLogger.Debug("Select all lines from grid")
            For i = 0 To Me.GridView1.DataRowCount - 1
                If GridView1.IsRowSelected(i) Then
                    Dim nRow = GridView1.GetDataRow(i)
                    _dt.ImportRow(nRow)
                    _dt.Rows(_dt.Rows.Count - 1)("Selector") = "1"
                Else
                    Dim nRow = GridView1.GetDataRow(i)
                    _dt.ImportRow(nRow)
                    _dt.Rows(_dt.Rows.Count - 1)("Selector") = "0"
                End If
            Next i
        End If
        _dt.TableName = GadgetCode
        pArgs._bo = _dt
    End Sub

    ''' <summary>
    ''' Builds a dictionary of the clicked row's values plus FocusedColumn and FocusedValue for the
    ''' drill-down items. An upload-picture item is added only when the clicked column uses
    ''' riGraphicsEdit and the cell has a value. A template item is added if one is created, and
    ''' Print is always added last.
    ''' </summary>
    Public Sub AddCellMenu(e As PopupMenuShowingEventArgs)
        If e Is Nothing Then
            Return
        End If

        Dim view As DevExpress.XtraGrid.Views.Grid.GridView = e.HitInfo.View
        Dim rowItem As Object = view.GetRow(e.HitInfo.RowHandle)
        Dim _dict As Dictionary(Of String, String) = BO.BOFactory.Obj2Dictionary(rowItem)
        If Not GridView1.FocusedColumn Is Nothing Then
            _dict.InsertUpdate("FocusedColumn", view.FocusedColumn.FieldName)
        End If

        _dict.InsertUpdate("FocusedValue", DNz(view.FocusedValue, String.Empty))
        Dim lMenu = CreateDrillDownMenus(_dict)
        For Each _item In lMenu
            e.Menu.Items.Add(_item)
        Next
        ' see if there is an add img menu
        Dim c As DevExpress.XtraGrid.Columns.GridColumn = e.HitInfo.Column
        If c IsNot Nothing AndAlso c.ColumnEdit IsNot Nothing AndAlso TypeOf (c.ColumnEdit) Is UI.Controls.riGraphicsEdit Then
            Dim imgLink = view.GetRowCellValue(e.HitInfo.RowHandle, c)
            If imgLink IsNot Nothing Then
                Dim uploadMenu = CreateUploadPictureMenu(imgLink.ToString)
                e.Menu.Items.Add(uploadMenu)
            End If
        End If

        Dim m As DXMenuItem = CreateOpenTemplateMenu()
        If m IsNot Nothing Then e.Menu.Items.Add(m)
        Dim printMenuItem As New DXMenuItem(SatResourceProxy.ResStr("Print"), Sub() GridControl1.PrintControl(GadgetID), CType(ResourceProxy.GetImg("miniPrint", Nothing), Image))
        e.Menu.Items.Add(printMenuItem)
    End Sub

    ''' <summary>
    ''' A double-click on a column header or its edge turns off auto width and sizes every column to
    ''' its best width. On the row indicator it runs _doubleClickCommand with the focused row's
    ''' values; anywhere else nothing happens.
    ''' </summary>
    Private Sub GridView1_DoubleClick(sender As Object, e As EventArgs) Handles GridView1.DoubleClick
        Dim _me As DXMouseEventArgs = TryCast(e, DXMouseEventArgs)
        If _me Is Nothing Then
            Return
        End If

        Dim hitInfo As GridHitInfo = GridView1.CalcHitInfo(_me.Location)
        If hitInfo Is Nothing Then
            Return
        End If

        Dim hitTest = hitInfo.HitTest
        If hitTest = GridHitTest.Column OrElse hitTest = GridHitTest.ColumnEdge Then
            GridView1.OptionsView.ColumnAutoWidth = False
            For Each col As GridColumn In GridView1.Columns
                col.Width = col.GetBestWidth
            Next
        ElseIf hitTest = GridHitTest.RowIndicator Then
            If _settings Is Nothing OrElse GridView1 Is Nothing OrElse GridView1.RowCount = 0 Then
                Return
            End If

            If Not String.IsNullOrWhiteSpace(_doubleClickCommand) Then
                Dim rowItem As Object = GridView1.GetFocusedRow
                If rowItem Is Nothing Then
                    Return
                End If

                Dim _dict As Dictionary(Of String, String) = BO.BOFactory.Obj2Dictionary(rowItem)
                PrepareAndRunCommand(_doubleClickCommand, _dict)
            End If
        End If
    End Sub

    ''' <summary>
    ''' For each non-empty argument value written in box brackets, such as "[OrderID]", the field's
    ''' values are collected from every selected data row. The bracketed text in the command is
    ''' replaced by those values joined with "|", so with OrderIDs 7 and 9 "id=[OrderID]" becomes
    ''' "id=7|9". If no selected row has the field, the placeholder stays as it is.
    ''' </summary>
    Private Sub GridView1_RowCheckStateChanged(sender As Object, e As DevExpress.Data.SelectionChangedEventArgs) Handles GridView1.SelectionChanged
        If _settings Is Nothing OrElse GridView1 Is Nothing OrElse GridView1.RowCount = 0 Then
            Return
        End If

        If String.IsNullOrWhiteSpace(_selectionChangedCommand) Then
            Return
        End If
        Dim _pArgs = velvatixCmdArgs.NewArgsFromURLLink(_selectionChangedCommand)
        Dim _urlCmd = _selectionChangedCommand
        Dim selectedRows = GridView1.GetSelectedRows

        For Each str As String In _pArgs.GetNonEmptyDictionary.Values
            If str.InsideBoxBracket Then
                Dim key = str.RemoveBoxBracket
                Dim _values As New List(Of String)
                For Each rowIdx In selectedRows
                    If rowIdx >= 0 Then
                        Dim _dict As Dictionary(Of String, String) = BO.BOFactory.Obj2Dictionary(GridView1.GetRow(rowIdx))
                        If _dict.ContainsKey(key) Then
                            _values.Add(_dict(key))
                        End If
                    End If
                Next
                If _values.Count > 0 Then
                    Dim valuestr = String.Join("|", _values.ToArray)
                    ' Replace swaps every occurrence of the bracketed text, not only the first.
                    _urlCmd = _urlCmd.Replace(str, valuestr)
                End If
            End If
        Next
        ' The row values are already written into the URL, so no dictionary is passed.
        PrepareAndRunCommand(_urlCmd, Nothing)
    End Sub

    ''' <summary>
    ''' Runs _selectCommand with the newly focused row's values each time the focus moves to a row.
    ''' </summary>
    Private Sub LayoutView1_FocusedRowChanged(sender As Object, e As DevExpress.XtraGrid.Views.Base.FocusedRowChangedEventArgs) Handles GridView1.FocusedRowChanged
        If _settings Is Nothing OrElse GridView1 Is Nothing OrElse GridView1.RowCount = 0 Then
            Return
        End If
        If String.IsNullOrWhiteSpace(_selectCommand) Then
            Return
        End If

        Dim rowItem As Object = GridView1.GetFocusedRow
        If rowItem Is Nothing Then
            Return
        End If

        Dim _dict As Dictionary(Of String, String) = BO.BOFactory.Obj2Dictionary(rowItem)
        PrepareAndRunCommand(_selectCommand, _dict)
    End Sub

    Friend Overrides Sub PrepareAndRunCommands(UrlCmd As String)
        Try
            Dim genericAckMsg As New List(Of String)
            Dim confirmed As Boolean = False
            Dim bNeedRefresh As Boolean = False
            ' Runs the command once per selected row; negative handles are skipped. Confirmation
            ' is asked at most once, at the first row that needs it, and cancelling stops at
            ' once, so rows already run stay run and no refresh or acknowledgement follows.
            For Each rowId In Me.GridView1.GetSelectedRows
                If rowId < 0 Then
                    Continue For
                End If

                Dim rowItem As Object = Me.GridView1.GetRow(rowId)
                Dim _dict As Dictionary(Of String, String) = BO.BOFactory.Obj2Dictionary(rowItem)
                If Not GridView1.FocusedColumn Is Nothing Then
                    _dict.InsertUpdate("FocusedColumn", GridView1.FocusedColumn.FieldName)
                End If

                ' FocusedColumn and FocusedValue come from the focused cell, so they are the same
                ' for every selected row.
                _dict.InsertUpdate("FocusedValue", DNz(GridView1.FocusedValue, String.Empty))

                Dim _pCmd = PrepareCommand(UrlCmd, _dict)
                ' Overwritten on each row, so whether a refresh happens depends on the last row
                ' prepared.
                bNeedRefresh = _pCmd.TriggerRefresh

                If Not String.IsNullOrWhiteSpace(_pCmd.GetConfirmationText) Then
                    If Not confirmed Then
                        If Not MsgBox.Confirm(_pCmd.GetConfirmationText) = DialogResult.OK Then
                            ' cancel everything
                            Exit Try
                        End If
                    End If
                    confirmed = True
                End If

                Me.Cursor = Cursors.WaitCursor
                ' The confirmation text and refresh flag are removed from the URL before it runs,
                ' because this loop already confirms once and refreshes once for the whole batch.
                Dim newUrlCommand As String = velvatixCmdArgs.SuppressConfirmationText(_pCmd._urlArgs)
                newUrlCommand = velvatixCmdArgs.SuppressRefresh(newUrlCommand)
                MyDashboard.RunURLCommand(_pCmd.ShortCut, newUrlCommand, _pCmd.GetValueByKey("window", String.Empty), Nothing)
                Dim ackMsg As String = _pCmd.GetAcknowledmentMsg
                If Not String.IsNullOrWhiteSpace(ackMsg) Then
                    genericAckMsg.Add(ackMsg)
                End If
            Next

            If bNeedRefresh Then
                MyDashboard.InvalidateCache()
                RefreshGadget()
            End If

            ' Acknowledgements from all rows are shown together in one message, one per line.
            If genericAckMsg.Count > 0 Then
                SendMsg(String.Join(Environment.NewLine, genericAckMsg.ToArray))
            End If
        Catch ex As Exception
            ' Any failure, including one after some rows have run, is shown through AlertError,
            ' and the cursor is then reset below.
            Me.AlertError(ex)
        End Try
        Me.Cursor = Cursors.Arrow
    End Sub

End Class

End Namespace
