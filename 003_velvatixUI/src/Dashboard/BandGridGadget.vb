' Shows a DataTable in a banded grid gadget, with bands built from a header range, per-column edit
' rights, and commands fired by double-click, selection and focus changes. LoadGadget loads
' settings if none are held, calls Run, binds data through LoadDataToGridEx (which then builds
' bands in AddBandedHeaders), and only then restores the saved layout, editors and band images in
' RenderGadget before translating and applying editable columns. RestoreSettingFromXML and
' SaveSettingsToXML round-trip the fields, with layout and custom editors held decompressed in
' memory and stored compressed. AssignDataSourceToCmdArgs and the view event handlers hand row
' values to commands through PrepareAndRunCommand.
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Grid
Imports velvatix.Helper
Imports velvatix.UI.Extensions
Imports DevExpress.XtraGrid.Views.BandedGrid
Imports DevExpress.XtraGrid.Views.BandedGrid.ViewInfo
Imports DevExpress.Utils.Menu
Imports velvatix.BO
Imports velvatix.Helper.spcExtensions
Imports velvatix.UI.Controls
Imports DevExpress.Skins
Imports DevExpress.Utils

Namespace Dashboard
Public Class BandGridGadget
    Inherits UCGadget

    ''' <summary>
    ''' Empty makes the grid read-only, "&lt;All&gt;" in any case makes it fully editable, and
    ''' anything else is a list of field names split on comma, pipe or semicolon; see
    ''' SetupEditableColumns.
    ''' </summary>
    Friend _editableColumns As String = String.Empty
    Friend _showSelector As Boolean = False
    Friend _ShowGroupHeader As Boolean = False
    Friend _ShowNavigator As Boolean = False
    Friend _ShowFindPanel As Boolean = False
    ''' <summary>
    ''' Saved grid layout, kept decompressed here and compressed in the settings XML; reapplied by
    ''' RenderGadget and RefreshGadget.
    ''' </summary>
    Friend _GridLayout As String = String.Empty

    Private _customEditors As String = String.Empty
    ''' <summary>
    ''' When both split flags are set, RenderGadget checks horizontal first, so the vertical split
    ''' is not applied.
    ''' </summary>
    Friend _splitVertical As Boolean = False
    Friend _splitHorizontal As Boolean = False
    ''' <summary>
    ''' Passed with _xls to BandReader in AddBandedHeaders; an empty value hides the bands.
    ''' </summary>
    Friend _headerRange As String = String.Empty
    ''' <summary>
    ''' Decided by AddBandedHeaders and not written to the settings XML, so it is recomputed on
    ''' every data load.
    ''' </summary>
    Private _showBands As Boolean = True
    Private _bandImages As String = String.Empty

    Public Sub New(ByVal id As String)
        MyBase.New()

        InitializeComponent()

        ' A blank id marks a new gadget whose ID comes from the hash code of a fresh GUID; any
        ' other id is reused and the gadget counts as existing.
        If String.IsNullOrWhiteSpace(id) Then
            _gadgetID = Guid.NewGuid().GetHashCode()
            _isNew = True
        Else
            _gadgetID = id
            _isNew = False
        End If
        ' The control name is "G" followed by the ID, e.g. id "42" gives "G42".
        Name = String.Format("G{0}", _gadgetID)
    End Sub

    Public Overrides Sub LoadGadget()
        Try
            ' Settings are read only when none are held yet, so a gadget restored from XML is not
            ' re-read.
            If _settings Is Nothing Then
                ReadGadgetSettingFromRFMSC(GadgetID)
            End If

            Cursor = Cursors.WaitCursor
            Run()
            ' Data is bound before RenderGadget so the restored layout and editors apply to the
            ' bound columns.
            LoadDataToGridEx()

            ' A layout restore failure is logged and only hides the group panel, so the data still
            ' shows.
            Try
                RenderGadget()
            Catch ex As Exception
                TextLogger.Log(ex)
                BandedGridView1.OptionsView.ShowGroupPanel = False
            End Try

            BandedGridView1.Translate()
            ' Runs after the layout restore, so the AllowEdit values set here are the last ones
            ' applied.
            SetupEditableColumns()

            ' Adding and deleting rows stay disabled even when columns are editable.
            BandedGridView1.OptionsBehavior.AllowAddRows = DevExpress.Utils.DefaultBoolean.False
            BandedGridView1.OptionsBehavior.AllowDeleteRows = DevExpress.Utils.DefaultBoolean.False


            BandedGridView1.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
            GadgetRootPanel.BorderStyle = _borderStyle
            ' Reapplies the band visibility decided in AddBandedHeaders after the layout restore
            ' has run.
            BandedGridView1.OptionsView.ShowBands = _showBands

        Catch ex As Exception
            ' Any failure is logged and reported via SendMsg; the cursor reset below runs in both
            ' cases.
            TextLogger.Log(ex)
            SendMsg(ex)
        End Try
        Cursor = Cursors.Arrow

    End Sub

    ''' <summary>
    ''' Restores the saved layout, custom editors and band images first, then sets the options
    ''' below, so these settings win over whatever the restored layout holds.
    ''' </summary>
    Private Sub RenderGadget()
        BandedGridView1.RestoreLayoutFromString(_GridLayout)
        BandedGridView1.RestoreCustomEditorsFromString(_customEditors)
        BandedGridView1.RestoreBandImages(_bandImages)

        BandedGridView1.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder

        BandedGridView1.OptionsView.ShowHorizontalLines = DevExpress.Utils.DefaultBoolean.True
        BandedGridView1.OptionsView.ShowVerticalLines = DevExpress.Utils.DefaultBoolean.True

        BandedGridView1.OptionsMenu.ShowGroupSummaryEditorItem = True
        BandedGridView1.OptionsMenu.ShowGroupSortSummaryItems = True

        BandedGridView1.OptionsView.ShowGroupPanel = _ShowGroupHeader
        GridControl1.UseEmbeddedNavigator = _ShowNavigator
        GridControl1.EmbeddedNavigator.TextLocation = DevExpress.XtraEditors.NavigatorButtonsTextLocation.Center

        If _ShowFindPanel Then
            BandedGridView1.ShowFindPanel()
            BandedGridView1.ShowFindPanel()
        Else
            BandedGridView1.HideFindPanel()
        End If

        ' The find text is cleared when the panel closes, and the panel is not pinned, so the user
        ' can close it.
        BandedGridView1.OptionsFind.ClearFindOnClose = True
        BandedGridView1.OptionsFind.AlwaysVisible = False

        If _splitHorizontal Then
            GridControl1.SplitHorizontal()
        ElseIf _splitVertical Then
            GridControl1.SplitVertial()
        End If

    End Sub
    ''' <summary>
    ''' Picks one of three modes from _editableColumns. For "Qty;Price" the list is {"Qty","Price"}:
    ''' the view becomes editable, those two columns get AllowEdit True and every other column
    ''' False. Empty entries such as in "Qty,,Price" are dropped, but entries are not trimmed and
    ''' matching is exact, so "Qty, Price" yields " Price", which matches no field.
    ''' </summary>
    Private Sub SetupEditableColumns()
        If String.IsNullOrWhiteSpace(_editableColumns) Then
            BandedGridView1.OptionsBehavior.Editable = False
            Return
        End If

        If _editableColumns.Equals("<All>", StringComparison.OrdinalIgnoreCase) Then
            BandedGridView1.OptionsBehavior.Editable = True
            Return
        End If

        Dim ecField = _editableColumns.Split(","c, "|"c, ";"c).Where(Function(_name) Not String.IsNullOrWhiteSpace(_name)).ToList()

        If ecField.Count > 0 Then
            BandedGridView1.OptionsBehavior.Editable = True
            For Each clm As BandedGridColumn In BandedGridView1.Columns
                If ecField.Contains(clm.FieldName) Then
                    clm.OptionsColumn.AllowEdit = True
                Else
                    clm.OptionsColumn.AllowEdit = False
                End If
            Next
        Else
            ' A value made only of separators, such as ",;", leaves no names and keeps the grid
            ' read-only.
            BandedGridView1.OptionsBehavior.Editable = False
        End If
    End Sub


    Private Sub LoadDataToGridEx()
        ' Uses ReadData over DataRange when a template is set or there is no query id; otherwise
        ' ReadQDData. With _template empty and _qdID "Q1", the query data is read.
        Dim data As DataTable = If(Not String.IsNullOrWhiteSpace(_template) OrElse String.IsNullOrEmpty(_qdID), ReadData(Me.DataRange, False), ReadQDData())
        GridControl1.DataSource = data

        ' Bands are built after binding because they claim columns by matching head names to bound
        ' column FieldNames.
        AddBandedHeaders()
    End Sub

    ''' <summary>
    ''' Calls Run, then reads a header tree from _xls over _headerRange. Each top-level head
    ''' replaces the existing bands with a new root band, and nested heads are placed by
    ''' AddChildren. No range or no heads hides the bands.
    ''' </summary>
    Public Sub AddBandedHeaders()
        Run()
        If Not String.IsNullOrWhiteSpace(_headerRange) Then
            Dim bandReader As New BO.BandReader(_xls, _headerRange)
            Dim heads As List(Of ColumnHead) = bandReader.GetHeaders()

            If heads.Count > 0 Then
                _showBands = True
                BandedGridView1.Bands.Clear()

                For Each h As ColumnHead In heads
                    Dim Band = BandedGridView1.Bands.Add()
                    Band.Name = h.Name
                    Band.Caption = h.Name

                    If h.Children.Count > 0 Then
                        For Each c As ColumnHead In h.Children
                            AddChildren(Band, c)
                        Next
                    Else
                        ' A top-level head with no children claims every column whose FieldName
                        ' equals its name exactly.
                        For Each clm As BandedGridColumn In BandedGridView1.Columns
                            If clm.FieldName = h.Name Then
                                clm.OwnerBand = Band
                            End If
                        Next
                    End If
                Next
            Else
                _showBands = False
            End If
        Else
            _showBands = False
        End If

        BandedGridView1.OptionsView.ShowBands = _showBands
    End Sub

    ''' <summary>
    ''' Recursive placement of one head under a parent band. A head with children becomes a nested
    ''' band of the parent and recurses. A leaf head creates no visible band and moves columns with
    ''' the same FieldName into the parent. E.g. root "Totals" with child "Amounts" holding "Net"
    ''' and "Tax" gives band Amounts inside Totals, holding columns Net and Tax.
    ''' </summary>
    Private Sub AddChildren(ByVal parent As GridBand, ByVal head As ColumnHead)
        Dim band As New GridBand()
        band.Name = String.Format("L{0}_{1}", band.BandLevel, head.Name)
        band.Caption = head.Name
        If head.Children.Count > 0 Then
            parent.Children.Add(band)

            For Each c As ColumnHead In head.Children
                AddChildren(band, c)
            Next
        Else
            For Each clm As BandedGridColumn In BandedGridView1.Columns
                If clm.FieldName = head.Name Then
                    clm.OwnerBand = parent
                End If
            Next
        End If
    End Sub
    Private Sub BandedGridView1_GroupLevelStyle(sender As Object, e As DevExpress.XtraGrid.Views.Grid.GroupLevelStyleEventArgs) Handles BandedGridView1.GroupLevelStyle
        ' Group rows at level n take the header appearance of the nth grouped column; nothing is
        ' combined when no column is returned.
        Dim column As GridColumn = BandedGridView1.GroupedColumns(e.Level)
        If column Is Nothing Then Return
        e.LevelAppearance.Combine(column.AppearanceHeader)
    End Sub

    Private Sub BandedGridView1_PopupMenuShowing(ByVal sender As Object, ByVal e As DevExpress.XtraGrid.Views.Grid.PopupMenuShowingEventArgs) Handles BandedGridView1.PopupMenuShowing
        GridView_PopupMenuShowing(sender, e)
    End Sub

    ''' <summary>
    ''' Base refresh, Run, then a data reload that rebuilds the bands, then the saved layout is
    ''' reapplied. Unlike LoadGadget it does not reapply custom editors, band images or
    ''' editable-column rules.
    ''' </summary>
    Public Overrides Sub RefreshGadget()
        Try
            Cursor = Cursors.WaitCursor
            MyBase.RefreshGadget()
            Run()
            LoadDataToGridEx()
            BandedGridView1.RestoreLayoutFromString(_GridLayout)

            BandedGridView1.Translate()

        Catch ex As Exception
            TextLogger.Log(ex)
            SendMsg(ex)
        End Try
        Cursor = Cursors.Arrow
    End Sub

    ''' <summary>
    ''' Fills pArgs._bo with a table that has the grid table's schema plus a "Selector" column,
    ''' holding rows picked by the "range" argument. pArgs is left untouched when it is Nothing or
    ''' the data source is not a DataTable.
    ''' </summary>
    Friend Overrides Sub AssignDataSourceToCmdArgs(ByVal pArgs As velvatixCmdArgs)

        If pArgs Is Nothing Then
            Return
        End If

        Dim dt As DataTable = TryCast(GridControl1.DataSource, DataTable)
        If dt Is Nothing Then
            Return
        End If

        Dim sel As DataTable = dt.Clone()

        ' The column is added only when absent, so a source column already named Selector is
        ' reused.
        If Not DataTableExtensions.MyColumns(sel).ContainsKey("Selector") Then
            sel.Columns.Add(New DataColumn("Selector"))
        End If

        Dim range As String = pArgs.GetValueByKey("range", String.Empty)
        ' The match is unanchored: "Selected" or "Y" takes this branch, "UnSelected" is excluded
        ' by the lookbehind, and the empty default matches neither pattern and falls through to
        ' the all-rows branch.
        If range.MatchesRegExp("Y|(?<!Un)Selected", True) Then
            Dim rIdxes As Integer() = BandedGridView1.GetSelectedRows()
            For Each rIdx As Integer In rIdxes
                ' Negative handles such as group rows are skipped; each imported row is tagged
                ' "1".
                If rIdx >= 0 Then
                    Dim r As DataRow = BandedGridView1.GetDataRow(rIdx)
                    sel.ImportRow(r)
                    sel.Rows(sel.Rows.Count - 1).Item("Selector") = "1"
                End If
            Next
        ElseIf range.MatchesRegExp("N|UnSelected", True) Then
            ' Walks data rows in row order and imports only the unselected ones, tagged "0".
            For rIdx As Integer = 0 To BandedGridView1.DataRowCount - 1
                If Not BandedGridView1.IsRowSelected(rIdx) Then
                    Dim r As DataRow = BandedGridView1.GetDataRow(rIdx)
                    sel.ImportRow(r)
                    sel.Rows(sel.Rows.Count - 1).Item("Selector") = "0"
                End If
            Next
        ElseIf 1 = 1 Then
            ' Imports every data row, tagged by selection state, e.g. three rows with only the
            ' middle one selected give Selector values "0","1","0".
            For rIdx As Integer = 0 To BandedGridView1.DataRowCount - 1
                If BandedGridView1.IsRowSelected(rIdx) Then
                    Dim r As DataRow = BandedGridView1.GetDataRow(rIdx)
                    sel.ImportRow(r)
                    sel.Rows(sel.Rows.Count - 1).Item("Selector") = "1"
                Else
                    Dim r As DataRow = BandedGridView1.GetDataRow(rIdx)
                    sel.ImportRow(r)
                    sel.Rows(sel.Rows.Count - 1).Item("Selector") = "0"
                End If
            Next
        End If

        ' The table is named with GadgetCode for whatever command consumes the args.
        sel.TableName = GadgetCode
        pArgs._bo = sel
    End Sub

    ''' <summary>
    ''' Adds drill-down items built from the clicked row's values, an upload-picture item on
    ''' graphics-edit cells that hold a value, a template item when one is created, and a print
    ''' item. e.Menu must be a DXSubMenuItem or the DirectCast throws.
    ''' </summary>
    Public Sub AddCellMenu(ByVal e As PopupMenuShowingEventArgs)
        If e Is Nothing Then
            Return
        End If

        Dim CurrentView As GridView = e.HitInfo.View
        Dim viewRow As Object = CurrentView.GetRow(e.HitInfo.RowHandle)

        Dim dic = BOFactory.Obj2Dictionary(viewRow)

        Dim menus = CreateDrillDownMenus(dic)

        For Each item As DXMenuItem In menus
            DirectCast(e.Menu, DXSubMenuItem).Items.Add(item)
        Next

        Dim clm As GridColumn = e.HitInfo.Column
        If clm IsNot Nothing AndAlso clm.ColumnEdit IsNot Nothing AndAlso TypeOf clm.ColumnEdit Is riGraphicsEdit Then
            Dim content As Object = CurrentView.GetRowCellValue(e.HitInfo.RowHandle, clm)
            If content IsNot Nothing Then
                Dim mOpen As DXMenuItem = CreateUploadPictureMenu(content.ToString())
                DirectCast(e.Menu, DXSubMenuItem).Items.Add(mOpen)
            End If
        End If

        Dim mTemplate As DXMenuItem = CreateOpenTemplateMenu()
        If mTemplate IsNot Nothing Then
            DirectCast(e.Menu, DXSubMenuItem).Items.Add(mTemplate)
        End If

        Dim mPrint As New DXMenuItem(SatResourceProxy.ResStr("Print"),
                                     Sub() PrintControl(GridControl1, GadgetID),
                                     velvatix.BO.ResourceProxy.GetImg("miniPrint", Nothing))
        DirectCast(e.Menu, DXSubMenuItem).Items.Add(mPrint)

    End Sub
    ''' <summary>
    ''' Double-clicking a band or column header sizes every column to its best width, with auto
    ''' width turned off so those widths stick. Double-clicking a cell runs _doubleClickCommand with
    ''' the focused row's values.
    ''' </summary>
    Private Sub BandedGridView1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles BandedGridView1.DoubleClick
        Dim ev As DevExpress.Utils.DXMouseEventArgs = TryCast(e, DevExpress.Utils.DXMouseEventArgs)
        If ev Is Nothing Then
            Return
        End If

        Dim info As BandedGridHitInfo = BandedGridView1.CalcHitInfo(ev.Location)
        If info Is Nothing Then
            Return
        End If

        If info.HitTest = BandedGridHitTest.Band OrElse
            info.HitTest = BandedGridHitTest.Column Then

            BandedGridView1.OptionsView.ColumnAutoWidth = False
            For Each c As BandedGridColumn In BandedGridView1.Columns
                c.Width = c.GetBestWidth()
            Next

        ElseIf info.HitTest = BandedGridHitTest.RowCell Then
            ' Needs loaded settings and at least one row before any command runs.
            If _settings Is Nothing OrElse BandedGridView1 Is Nothing OrElse BandedGridView1.RowCount = 0 Then
                Return
            End If
            If Not String.IsNullOrWhiteSpace(_doubleClickCommand) Then
                Dim focusedRow = BandedGridView1.GetFocusedRow()
                If focusedRow Is Nothing Then
                    Return
                End If
                Dim dic = BOFactory.Obj2Dictionary(focusedRow)

                PrepareAndRunCommand(_doubleClickCommand, dic)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Builds the command URL by replacing each bracketed argument with the comma-joined values of
    ''' that field across all selected rows, then runs it without a row dictionary. E.g. "[ID]" with
    ''' selected rows of ID 5 and 7 becomes "5,7". Replace works on the whole URL, so every
    ''' occurrence is swapped, and an argument with no values found stays as written.
    ''' </summary>
    Private Sub BandedGridView1_RowCheckStateChanged(ByVal sender As Object, ByVal e As DevExpress.Data.SelectionChangedEventArgs) Handles BandedGridView1.SelectionChanged

        If _settings Is Nothing OrElse BandedGridView1 Is Nothing OrElse BandedGridView1.RowCount = 0 Then
            Return
        End If
        If String.IsNullOrWhiteSpace(_selectionChangedCommand) Then
            Return
        End If

        Dim args As velvatixCmdArgs = velvatixCmdArgs.NewArgsFromURLLink(_selectionChangedCommand)
        Dim cmdUrl As String = _selectionChangedCommand
        Dim IndexList As Integer() = BandedGridView1.GetSelectedRows()
        For Each arg As String In args.GetNonEmptyDictionary().Values
            If arg.InsideBoxBracket() Then
                Dim fieldName As String = arg.RemoveBoxBracket
                Dim valueList As New List(Of String)
                For Each Index As Integer In IndexList
                    If Index >= 0 Then
                        Dim r = BOFactory.Obj2Dictionary(BandedGridView1.GetRow(Index))

                        If r.ContainsKey(fieldName) Then
                            valueList.Add(r(fieldName))
                        End If
                    End If
                Next

                If valueList.Count > 0 Then
                    Dim newValue As String = String.Join(",", valueList.ToArray())
                    cmdUrl = cmdUrl.Replace(arg, newValue)
                End If
            Else
                Continue For
            End If
        Next

        PrepareAndRunCommand(cmdUrl, Nothing)

    End Sub
    ''' <summary>
    ''' Runs _selectCommand with the newly focused row's values, under the same guards as the other
    ''' handlers.
    ''' </summary>
    Private Sub LayoutView1_FocusedRowChanged(ByVal sender As Object, ByVal e As DevExpress.XtraGrid.Views.Base.FocusedRowChangedEventArgs) Handles BandedGridView1.FocusedRowChanged
        If _settings Is Nothing OrElse BandedGridView1 Is Nothing OrElse BandedGridView1.RowCount = 0 Then
            Return
        End If

        If Not String.IsNullOrWhiteSpace(_selectCommand) Then
            Dim focusedRow = BandedGridView1.GetFocusedRow()
            If focusedRow Is Nothing Then
                Return
            End If

            Dim dic = BOFactory.Obj2Dictionary(focusedRow)

            PrepareAndRunCommand(_selectCommand, dic)
        End If
    End Sub

    ''' <summary>
    ''' Calls the base first, then reads each element with the default Nz falls back to. Layout and
    ''' custom editors are decompressed; header range, band images and editable columns are read as
    ''' plain strings.
    ''' </summary>
    Protected Overrides Sub RestoreSettingFromXML(xmlStr As String)
        MyBase.RestoreSettingFromXML(xmlStr)
        _showSelector = Nz(_settings.Descendants("_showSelector").Value, False)
        _ShowGroupHeader = Nz(_settings.Descendants("_ShowGroupHeader").Value, False)
        _ShowNavigator = Nz(_settings.Descendants("_ShowNavigator").Value, False)
        _ShowFindPanel = Nz(_settings.Descendants("_ShowFindPanel").Value, False)
        _splitHorizontal = Nz(_settings.Descendants("_splitHorizontal").Value, False)
        _splitVertical = Nz(_settings.Descendants("_splitVertical").Value, False)
        _GridLayout = Nz(_settings.Descendants("_GridLayout").Value, String.Empty).Decompress()
        _customEditors = Nz(_settings.Descendants("_customEditors").Value, String.Empty).Decompress()
        _headerRange = Nz(_settings.Descendants("_headerRange").Value, String.Empty)
        _bandImages = Nz(_settings.Descendants("_bandImages").Value, String.Empty)

        _editableColumns = Nz(_settings.Descendants("_editableColumns").Value, String.Empty)
    End Sub
    ''' <summary>
    ''' Group panel and find panel are saved from the view's current state rather than the fields,
    ''' so user toggles persist. The layout is recaptured from the view unless _isReset is set, in
    ''' which case the held _GridLayout is written; custom editors are always recaptured.
    ''' </summary>
    Protected Overrides Function SaveSettingsToXML() As System.Xml.Linq.XElement

        Dim gadgetNode As XElement = MyBase.SaveSettingsToXML()
        gadgetNode.SetElementValue("_showSelector", _showSelector)
        gadgetNode.SetElementValue("_ShowGroupHeader", BandedGridView1.OptionsView.ShowGroupPanel)
        gadgetNode.SetElementValue("_ShowNavigator", _ShowNavigator)
        gadgetNode.SetElementValue("_ShowFindPanel", BandedGridView1.IsFindPanelVisible)
        gadgetNode.SetElementValue("_splitHorizontal", _splitHorizontal)
        gadgetNode.SetElementValue("_splitVertical", _splitVertical)
        gadgetNode.SetElementValue("_headerRange", _headerRange)

        gadgetNode.SetElementValue("_bandImages", BandedGridView1.SaveBandImages())

        If Not _isReset Then
            _GridLayout = BandedGridView1.SaveLayoutToString
        End If
        gadgetNode.SetElementValue("_GridLayout", _GridLayout.Compress())

        Dim customEditors As String = BandedGridView1.SaveCustomEditorsToString()
        gadgetNode.SetElementValue("_customEditors", customEditors.Compress())

        gadgetNode.SetElementValue("_editableColumns", _editableColumns)

        Return gadgetNode
    End Function


End Class
End Namespace
