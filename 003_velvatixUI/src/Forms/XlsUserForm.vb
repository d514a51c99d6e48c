Imports System.ComponentModel
Imports DevExpress.XtraEditors
Imports velvatix.Helper
Imports DevExpress.XtraGrid.Columns
Imports velvatix.BO.Forms
Imports DevExpress.XtraGrid
Imports DevExpress.XtraTreeList.Columns
Imports DevExpress.XtraTreeList
Imports FlexCel.Core
Imports FlexCel.XlsAdapter
Imports velvatix.BO
Imports velvatix.UI.Forms
Imports velvatix.UI.Extensions

Namespace Forms
Public Class XlsUserForm

    ''' <summary>
    ''' Workbook behind the form, either passed in by a constructor or opened by GetXLS; every cell
    ''' read, write and recalculation in this class goes through it.
    ''' </summary>
    Private _xls As XlsFile = Nothing
    ''' <summary>
    ''' Pending single-cell edits keyed by CellInfo.ToString; UpdateAndRecalculateXls writes them to
    ''' the workbook and clears the list, and MarkOld clears it without writing.
    ''' </summary>
    Protected _dirtyList As Dictionary(Of String, CellInfo)
    ''' <summary>
    ''' Built on first use by GetXlsCellInfos; UpdateUserForm_Editors sets it to Nothing so the next
    ''' call reads the cells from the workbook again.
    ''' </summary>
    Private _cellInfoList As List(Of CellInfo)
    Private _gridInfoList As List(Of TableRangeInfo)
    Private _treeInfoList As List(Of TableRangeInfo)

#Region "Initialization"


    ''' <summary>
    ''' Returns the cached workbook; when none is cached or Reload is True, it makes sure the
    ''' template file for _pbfInfo.ReportTemplate exists and opens a fresh copy, so any unsaved
    ''' edits in the previous instance are dropped. _pbfInfo must be set first.
    ''' </summary>
    Public Function GetXLS(Optional Reload As Boolean = False) As XlsFile
        If _xls Is Nothing OrElse Reload = True Then
            Dim fn = FlexcelRepository.CreateTemplateIfNotExists(_pbfInfo.ReportTemplate)
            _xls = New XlsFile(True)
            _xls.Open(fn)
        End If
        Return _xls
    End Function

    ''' <summary>
    ''' Reads every value in the current workbook into one dictionary; PrepareCommand uses it to
    ''' fill placeholders left over after the caller's own values.
    ''' </summary>
    Public Overrides Function GetFormVariables() As Dictionary(Of String, Object)
        Dim objXlsReader As New ExcelReader(GetXLS(False))
        Return objXlsReader.ReadToDictionary(True)
    End Function

    ''' <summary>
    ''' Builds a new form from a workbook that is already open, so _isNew is always True here; pXls
    ''' is used at once and must not be Nothing.
    ''' </summary>
    Sub New(pXls As XlsFile, FormInfo As PBFInfo, ReadOnlyMode As String)

        ' This call is required by the designer.
        InitializeComponent()
        FLC.OptionsCustomizationForm.ShowPropertyGrid = True
        ' Add any initialization after the InitializeComponent() call.
        _xls = pXls
        _pbfInfo = FormInfo
        _xls.RemoveLanletecXLPrefixInFunctions()
        _isReadonly = ReadOnlyMode
        _isNew = True
    End Sub

    ''' <summary>
    ''' Builds the form from stored form data, taking both the workbook and the form info from the
    ''' PFD and copying its IsNew flag.
    ''' </summary>
    Sub New(pFormData As PFD, ReadOnlyMode As String)
        ' This call is required by the designer.
        InitializeComponent()
        _xls = pFormData.GetXls()
        _pbfInfo = pFormData.GetPbfInfo
        _isReadonly = ReadOnlyMode
        ' Locked data has its workbook passed to BurnDownFormulas; only unlocked data gets the
        ' prefix-removal step that the other constructor always applies.
        If pFormData.IsLocked Then
            BurnDownFormulas()
        Else
            _xls.RemoveLanletecXLPrefixInFunctions()
        End If
        _isNew = pFormData.IsNew
    End Sub


#End Region

#Region "Load Controls"

    ''' <summary>
    ''' Creates one layout item per named form cell, then one per grid and one per tree, adding each
    ''' to FLC and to _myLayoutControlItems in that order. Cells with an entry in _convertedControls
    ''' are built with that override.
    ''' </summary>
    Protected Overrides Sub AddFormControl()
        Dim ctrNameList As New List(Of String)
        For Each info In GetXlsCellInfos()
            Dim layoutitem As DevExpress.XtraLayout.LayoutControlItem = Nothing
            If _convertedControls.ContainsKey(info.Name) Then
                layoutitem = velvatixEditorFactory.BuildLayoutControlItem(info, _convertedControls(info.Name))
            Else
                layoutitem = velvatixEditorFactory.BuildLayoutControlItem(info)
            End If
            If Not layoutitem.Control Is Nothing Then
                Dim ctrName = layoutitem.Control.Name
                ' When two cells produce the same control name, the first keeps it and each later
                ' one is renamed "ctr" plus its layout item name. Only first occurrences are added
                ' to ctrNameList.
                If ctrNameList.Contains(ctrName) Then
                    layoutitem.Control.Name = "ctr" & layoutitem.Name
                Else
                    ctrNameList.Add(ctrName)
                End If
            End If

            FLC.AddItem(layoutitem)
            _myLayoutControlItems.Add(layoutitem)
        Next

        'add grids
        For Each Info In GetXlsGridInfos()
            Dim layoutitem As DevExpress.XtraLayout.LayoutControlItem = Nothing
            layoutitem = velvatixEditorFactory.BuildGridLayoutcontrolItem(Info)
            FLC.AddItem(layoutitem)
            _myLayoutControlItems.Add(layoutitem)
        Next

        'add tree
        For Each Info In GetXlsTreeInfos()
            Dim layoutitem As DevExpress.XtraLayout.LayoutControlItem = Nothing
            layoutitem = velvatixEditorFactory.BuildTreeLayoutControlItem(Info)
            FLC.AddItem(layoutitem)
            _myLayoutControlItems.Add(layoutitem)
        Next
    End Sub
#End Region


#Region "Handle Changes"

    ''' <summary>
    ''' Editors hand their bound cell info and text value to SubmitXlsValue, which decides whether
    ''' anything reaches the workbook.
    ''' </summary>
    Public Overrides Sub SubmitValue(pEditor As IpbsEditor)
        Me.SubmitXlsValue(pEditor.MyCellinfo, pEditor.Value)
    End Sub

    ''' <summary>
    ''' Values containing "#NAME?" or "#VALUE!" are ignored, as is a missing cell info. Otherwise
    ''' the value may be validated, then stored only when its trimmed text differs from the cell's
    ''' current text, and the dirty list is flushed to the workbook and recalculated.
    ''' </summary>
    Private Sub SubmitXlsValue(Info As CellInfo, NewValue As String)
        If Not NewValue.MatchesRegExp("\#NAME\?|\#VALUE\!", True) AndAlso Not Info Is Nothing Then
            ' Validation runs only for cells flagged ShowErrorMessage; on other cells an invalid
            ' value is accepted without a check.
            If Info.ShowErrorMessage Then   'Check if value is valid only show to user if requies by showerror for now
                'Check cell validation 
                TextLogger.Debug("Check if entered value '{0}' is valid at cell {1}", Info.CellValue, Info.CellAddress)
                If Not Info.CheckCellValidation(GetXLS(False), NewValue) Then
                    MsgBox.Confirm("{0}:{1}", Info.GetCellErrorMessageHeader(), Info.GetCellErrorMessage())
                    ' A rejected value is never written; refreshing the editors puts the cell's
                    ' current value back into the control.
                    Me.UpdateUserForm_Editors() 'the editor shows the cell's value again
                    Return
                Else
                    TextLogger.Debug("Value '{0}' is valid at cell {1}", Info.CellValue, Info.CellAddress)
                End If
            End If
            Dim newText As String = NewValue.Trim
            ' Clearing an editor whose template formula starts with "=" while the cell still shows
            ' text puts the formula back. For example, clearing a cell whose template is
            ' "=SUM(B2:B5)" writes that formula instead of a blank.
            If String.IsNullOrEmpty(newText) AndAlso Info.TemplateFormula.StartsWith("=") AndAlso Not String.IsNullOrEmpty(Info.Text) Then 'Refersh template formula
                newText = Info.TemplateFormula
            End If
            If Not Info.Text.Trim = newText Then
                TextLogger.Debug("Changing cell {2} info value from '{0}' to '{1}'", Info.Value, newText, Info.CellAddress)
                Info.Value = newText
                If Info.IsDirty Then
                    TextLogger.Debug("Changed cell {0} is added to the dirty list", Info.CellAddress)
                    Me.AddDirtyCellInfo(Info)
                    ' ForceUpdate is False because the dirty list was just filled, so the flush
                    ' and recalculation happen anyway.
                    Me.UpdateAndRecalculateXls(ForceUpdate:=False)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Strings that start with "=" are parsed as FlexCel formulas. If parsing throws, the exception
    ''' text is written into the cell instead, so a bad formula shows up in the cell rather than
    ''' raising an error. Indices are FlexCel's 1-based sheet, row and column.
    ''' </summary>
    Private Sub SetCellValue(CellValue As Object, sIdx As Integer, rIdx As Long, cIdx As Integer)
        If TypeOf CellValue Is String AndAlso CellValue.ToString.StartsWith("=") Then
            Try
                _xls.SetCellValue(sIdx, rIdx, cIdx, New TFormula(CellValue))
            Catch ex As Exception
                _xls.SetCellValue(sIdx, rIdx, cIdx, ex.Message)
            End Try

        Else
            _xls.SetCellValue(sIdx, rIdx, cIdx, CellValue)
        End If
    End Sub

    ''' <summary>
    ''' Reads the workbook cell behind a grid cell, mapping the grid row through GetExcelRowIndex.
    ''' It returns "header:message" when the cell is invalid and an empty string otherwise; negative
    ''' row handles are not checked.
    ''' </summary>
    Friend Overrides Function ValidateCellValue(pGridInfo As TableRangeInfo, pColinfo As ColumnInfo, pRowHandle As Integer) As String
        Dim rowhandle = pRowHandle
        If pRowHandle >= 0 Then
            Dim sIdx = pGridInfo.SheetIdx
            Dim cIdx = pColinfo.ExcelColIdx
            Dim rIdx = pGridInfo.GetExcelRowIndex(rowhandle)
            Dim newCellInfo = _xls.ReadCellInfo(sIdx, rIdx, cIdx)
            If Not newCellInfo.IsValid Then
                Return String.Format("{0}:{1}", newCellInfo.GetCellErrorMessageHeader, newCellInfo.GetCellErrorMessage())
            End If
        End If
        Return String.Empty
    End Function

    ''' <summary>
    ''' Copies the formula from a column's sample cell into one target cell, using NoneDown mode so
    ''' no rows are inserted. The active sheet is switched to the target sheet for the copy, then
    ''' set back.
    ''' </summary>
    Private Sub CopySampleFormula(Sample As CellInfo, sIdx As Integer, rIdx As Long, cIdx As Integer)
        Try
            ' With no sample cell, or a sample cell without a formula, the target cell is left
            ' unchanged.
            If Sample Is Nothing OrElse String.IsNullOrEmpty(Sample.Formula) Then Return
            Dim currCell = New TXlsCellRange(Sample.Row, Sample.Col, Sample.Row, Sample.Col)
            Dim cSheetIdx = _xls.ActiveSheet
            _xls.ActiveSheet = sIdx
            _xls.InsertAndCopyRange(currCell, rIdx, cIdx, 1, TFlxInsertMode.NoneDown, TRangeCopyMode.Formulas, _xls, Sample.Sheet)
            _xls.ActiveSheet = cSheetIdx
        Catch ex As Exception
            TextLogger.Log(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Restores a grid cell to its column default by copying the sample formula back, then
    ''' recalculates, reloads that grid row and refreshes the single-cell editors so cells that
    ''' depend on it update too.
    ''' </summary>
    Friend Overrides Sub ResetCellValue(pGridInfo As TableRangeInfo, Grid As ITabularControl, e As CellChangedArgs)
        Dim rowhandle = e.RowHandle
        ' A negative handle is treated as the last row; with 5 rows it becomes handle 4.
        If e.RowHandle < 0 Then rowhandle = Grid.RowCount() - 1
        Dim columnName = e.FieldName
        Dim colInfos = pGridInfo.GetColumnInfoDic
        ' Fields with no column mapping are ignored, and nothing is marked dirty for them.
        If colInfos.ContainsKey(columnName) Then
            Dim colInfo = colInfos(columnName)
            Dim sIdx = pGridInfo.SheetIdx
            Dim cIdx = colInfo.ExcelColIdx
            Dim rIdx = pGridInfo.GetExcelRowIndex(rowhandle)
            Me.CopySampleFormula(colInfo.SampleCellInfo, sIdx, rIdx, cIdx)
            _isDirty = True

            _xls.Recalc()
            Grid.ReloadRowFromXls(_xls, rowhandle)
            Me.UpdateUserForm_Editors()
        End If

    End Sub


    ''' <summary>
    ''' Writes a grid edit straight to the workbook, bypassing _dirtyList, then recalculates,
    ''' reloads the row and refreshes the editors.
    ''' </summary>
    Friend Overrides Sub SubmitCellValue(pGridInfo As TableRangeInfo, Grid As ITabularControl, e As CellChangedArgs)
        Dim rowhandle = e.RowHandle
        If e.RowHandle < 0 Then rowhandle = Grid.RowCount() - 1
        Dim columnName = e.FieldName
        Dim colInfos = pGridInfo.GetColumnInfoDic
        If colInfos.ContainsKey(columnName) Then
            Dim colInfo = colInfos(columnName)
            Dim sIdx = pGridInfo.SheetIdx
            Dim cIdx = colInfo.ExcelColIdx
            Dim rIdx = pGridInfo.GetExcelRowIndex(rowhandle)
            Dim newVal = e.Value
            ' A blank value in a column whose sample cell has a formula is not written; reloading
            ' the row shows the cell's existing workbook value again.
            If StrUtilities.DNz(newVal, String.Empty) = String.Empty Then
                If colInfo.SampleCellInfo IsNot Nothing AndAlso Not String.IsNullOrEmpty(colInfo.SampleCellInfo.Formula) Then
                    Grid.ReloadRowFromXls(_xls, rowhandle)
                    Return
                End If
            End If
            Me.SetCellValue(newVal, sIdx, rIdx, cIdx)
            _isDirty = True

            _xls.Recalc()
            Grid.ReloadRowFromXls(_xls, rowhandle)
            Me.UpdateUserForm_Editors()
        End If
    End Sub

    ''' <summary>
    ''' Removing and re-adding means a cell edited twice before a flush keeps only its latest info.
    ''' The form is also flagged dirty.
    ''' </summary>
    Private Sub AddDirtyCellInfo(info As CellInfo)
        If _dirtyList Is Nothing Then
            _dirtyList = New Dictionary(Of String, CellInfo)
        End If
        If _dirtyList.ContainsKey(info.ToString) Then
            _dirtyList.Remove(info.ToString)
        End If
        _dirtyList.Add(info.ToString, info)
        _isDirty = True
    End Sub
    ''' <summary>
    ''' Writes every pending cell, clears the list, recalculates once and refreshes the editors.
    ''' With nothing pending, it recalculates and refreshes only when ForceUpdate is True.
    ''' </summary>
    Private Sub UpdateAndRecalculateXls(Optional ForceUpdate As Boolean = False)
        If Not _dirtyList Is Nothing AndAlso _dirtyList.Count > 0 Then
            TextLogger.Debug("Updating to XLS, the dirty list hase {0} item", _dirtyList.Count)
            For Each kvp In _dirtyList
                Dim info = kvp.Value
                TextLogger.Debug("Submit value '{0}' to xls cell {1}", info.CellValue, info.CellAddress)
                SetCellValue(info.CellValue, info.Sheet, info.Row, info.Col)
            Next
            ' The list is cleared before recalculating, so the editor refresh that follows starts
            ' with no pending edits.
            _dirtyList.Clear()
            TextLogger.Debug("Done update, clear the dirty list and recalculate excel")
            _xls.Recalc()
            Me.UpdateUserForm_Editors()
        ElseIf ForceUpdate Then
            _xls.Recalc()
            Me.UpdateUserForm_Editors()
        End If

    End Sub

#End Region

#Region "Grid & Tree"

    ''' <summary>
    ''' Read-only forms do nothing. The insert position comes from the workbook row for index
    ''' RowCount, minus one. The sample row is the table's own sample row if it has one, otherwise
    ''' two rows above that workbook row, and the workbook row itself when that is not positive.
    ''' Example: workbook row 12 with no sample row gives InsertRows(11, 10).
    ''' </summary>
    Friend Overrides Sub AddRow(pGridInfo As TableRangeInfo, gv As ITabularControl)
        If _isReadonly Then Return
        Dim cSheetIdx = _xls.ActiveSheet
        _xls.ActiveSheet = pGridInfo.SheetIdx
        Dim rowhandle = pGridInfo.GetExcelRowIndex(gv.RowCount())
        Dim sampleroindex = pGridInfo.GetExcelSampleRowIndex()
        If sampleroindex < 0 Then
            sampleroindex = rowhandle - 2
        End If
        If sampleroindex <= 0 Then
            sampleroindex = rowhandle
        End If
        _xls.InsertRows(rowhandle - 1, sampleroindex)
        _xls.ActiveSheet = cSheetIdx

    End Sub

    ''' <summary>
    ''' Deletes the selected grid rows and their workbook rows, working from the last selected index
    ''' to the first, so that deleting one row does not shift the handles still waiting to be
    ''' processed.
    ''' </summary>
    Friend Overrides Sub DeleteRow(pGridInfo As TableRangeInfo, gv As ITabularControl)
        If Not _isReadonly Then
            Dim indicies = gv.GetSelectedIndices
            Dim numItems As Int32 = indicies.Count
            If numItems > 0 Then
                Me._isDirty = True
                Dim lastConfirmation = String.Empty
                Dim confirmed As Boolean = False
                ' With selected indices [1, 3], handle 3 is processed first and handle 1 second.
                For i As Integer = 1 To numItems
                    Dim rowhandle As Integer = indicies(numItems - i)
                    If rowhandle >= 0 Then
                        'Delete row handle at line i
                        'execute the delete command if available
                        If Not String.IsNullOrWhiteSpace(gv.DeleteCommand.CommandText) Then
                            Dim RowD As Dictionary(Of String, String) = gv.GetRowDictionaryAtIndex(rowhandle)
                            ' The command text gets this row's values and then workbook values
                            ' filled in before it is stored as DecoratedCommandText.
                            gv.DeleteCommand.DecoratedCommandText = PrepareCommand(gv.DeleteCommand.CommandText, RowD)
                            ' The user is asked at most once per call; after OK, later rows are
                            ' not asked. Cancel leaves the loop, so this row and every
                            ' earlier-indexed row stay in place.
                            If Not confirmed Then
                                If gv.DeleteCommand.RunImmediately AndAlso Not lastConfirmation.Equals(gv.DeleteCommand.Confirmation) Then
                                    lastConfirmation = gv.DeleteCommand.Confirmation.DecorateWithDictionary(RowD, False, "")
                                    If Not String.IsNullOrWhiteSpace(lastConfirmation) Then
                                        If Not MsgBox.Confirm(lastConfirmation) = DialogResult.OK Then Exit For
                                        confirmed = True
                                    End If
                                End If
                            End If
                            ' Immediate commands in the application's own URL scheme go to the
                            ' parent UCBase with silent arguments, and other immediate commands
                            ' are launched as a process. Commands that are not immediate are
                            ' queued in _batchCommands, which ReadUserForm2PFD runs later.
                            If gv.DeleteCommand.RunImmediately Then
                                If gv.DeleteCommand.Command.MatchesRegExp("^lanletec\:\/\/", True) Then
                                    Dim m = Me.GetParent(Of UCBase)()
                                    Dim args As velvatixCmdArgs = gv.DeleteCommand.CreateSilentCmdArgs
                                    If Not m Is Nothing Then
                                        m.RunURLCommand(args)
                                    End If
                                Else
                                    Process_Launcher.Process_Start(gv.DeleteCommand.Command)
                                End If
                            Else
                                _batchCommands.Add(gv.DeleteCommand.CreateCmdArgs)
                            End If

                        End If

                        gv.DeleteRow(rowhandle)

                        ' The matching workbook row is deleted on the grid's sheet, with the
                        ' active sheet switched for the call and then restored.
                        Dim ExcelRow = pGridInfo.GetExcelRowIndex(rowhandle)
                        Dim cSheetIdx = _xls.ActiveSheet
                        _xls.ActiveSheet = pGridInfo.SheetIdx
                        _xls.DeleteRows(ExcelRow)
                        _xls.ActiveSheet = cSheetIdx
                    End If

                Next
            End If
        End If

    End Sub

#End Region

#Region "Properties"


    ''' <summary>
    ''' True when the flag is set or edits are pending. Once pending edits are seen, the flag stays
    ''' True until MarkOld clears it.
    ''' </summary>
    Public Overrides ReadOnly Property IsDirty() As Boolean
        Get
            If _isDirty Then Return True
            If Not _dirtyList Is Nothing Then
                _isDirty = If(_isDirty OrElse _dirtyList.Count > 0, True, False)
            End If
            Return _isDirty

        End Get
    End Property

    ''' <summary>
    ''' Clears the flag and drops any pending edits without writing them to the workbook.
    ''' </summary>
    Public Overrides Sub MarkOld()
        _isDirty = False
        If Not _dirtyList Is Nothing Then
            _dirtyList.Clear()
        End If
    End Sub

#End Region

#Region "Reader"
    ''' <summary>
    ''' Builds the cache once, with one CellInfo per form-control name and names that yield no info
    ''' skipped. Editable flags are reapplied on every call. The list returned is a new copy sorted
    ''' by _tabGroup; OrderBy keeps the read order within a group, and the cached list itself stays
    ''' unsorted.
    ''' </summary>
    Private Function GetXlsCellInfos() As List(Of CellInfo)
        If _cellInfoList Is Nothing Then
            _cellInfoList = New List(Of CellInfo)

            Dim xlsReader As New ExcelReader(GetXLS(False))
            Dim list = xlsReader.GetNameInfos_FormControl()
            If list.Count > 0 Then
                Dim infoReader As New XlsInfoReader(_xls, False)
                For Each pname In list
                    Dim Info = infoReader.ReadCellInfo(pname.Code)
                    If Not Info Is Nothing Then
                        _cellInfoList.Add(Info)
                    End If
                Next
            End If

        End If
        MarkingEditableCells(_cellInfoList)
        Return _cellInfoList.OrderBy(Function(info) info._tabGroup).ToList()
    End Function


    ''' <summary>
    ''' Read once using the regex "^t_|^grid_" and cached; editable flags on the columns are
    ''' reapplied on each call.
    ''' </summary>
    Private Function GetXlsGridInfos() As List(Of TableRangeInfo)
        If _gridInfoList Is Nothing Then
            Dim InfoReader As New XlsInfoReader(GetXLS(False), False)
            _gridInfoList = InfoReader.GetTableInfos("^t_|^grid_")
        End If
        MarkingEditableColumns(_gridInfoList)
        Return _gridInfoList
    End Function

    Private Function GetXlsTreeInfos() As List(Of TableRangeInfo)
        If _treeInfoList Is Nothing Then
            Dim InfoReader As New XlsInfoReader(GetXLS(False), False)
            _treeInfoList = InfoReader.GetTableInfos("^tree_")
        End If
        MarkingEditableColumns(_treeInfoList)
        Return _treeInfoList
    End Function


    ''' <summary>
    ''' Saves each editor's TemplateFormula by cell name, rereads every cell info from the workbook
    ''' so editors show values after recalculation, copies the saved TemplateFormula onto the new
    ''' infos, then hands each editor the info whose Name equals its key and refreshes its control.
    ''' If a name repeats, the first one wins.
    ''' </summary>
    Private Sub UpdateUserForm_Editors()
        'Update Editors
        Dim MyEditors = GetMyEditors()
        Dim MyEditorState As New Dictionary(Of String, CellInfo)
        For Each kvpEditor In MyEditors
            Dim Info = kvpEditor.Value.MyCellinfo
            If Not Info Is Nothing AndAlso Not MyEditorState.ContainsKey(Info.Name) Then
                MyEditorState.Add(Info.Name, Info)
            End If
        Next
        ' Without clearing the cache, GetXlsCellInfos would return the old infos with values from
        ' before the recalculation.
        _cellInfoList = Nothing
        Dim MyInfoList = Me.GetXlsCellInfos
        root.BeginUpdate()
        Dim DicCellInfo As New Dictionary(Of String, CellInfo)
        For Each Info As CellInfo In MyInfoList
            If MyEditorState.ContainsKey(Info.Name) Then
                ' SubmitXlsValue restores this formula when an editor is cleared, so it must carry
                ' over from one reread to the next.
                Info.TemplateFormula = MyEditorState(Info.Name).TemplateFormula
            End If
            If Not DicCellInfo.ContainsKey(Info.Name) Then
                DicCellInfo.Add(Info.Name, Info)
            End If
        Next

        For Each kvpEditor In MyEditors
            If DicCellInfo.ContainsKey(kvpEditor.Key) Then
                kvpEditor.Value.MyCellinfo = DicCellInfo(kvpEditor.Key)
                kvpEditor.Value.UpdateControlValue()
            End If
        Next

        root.EndUpdate()
    End Sub

    ''' <summary>
    ''' With no editable areas, the flags are left as they are. An entry "&lt;ReadOnly&gt;" makes
    ''' the whole form read-only. Otherwise a cell is editable only when its CellCoordinate is one
    ''' of the listed coordinates.
    ''' </summary>
    Private Sub MarkingEditableCells(thelist As IEnumerable(Of CellInfo))
        If thelist.Count = 0 Then Exit Sub
        If _editableAreas Is Nothing OrElse _editableAreas.Count = 0 Then Exit Sub
        If _editableAreas.Contains("<ReadOnly>") Then
            _isReadonly = True
            Exit Sub
        End If
        Dim rgeList = GetEditableCoordinate()
        Using e = thelist.GetEnumerator
            While e.MoveNext
                Dim o = e.Current
                If rgeList.Contains(o.CellCoordinate) Then
                    o.EditableV45 = True
                Else
                    o.EditableV45 = False
                End If
            End While
        End Using
    End Sub

    ''' <summary>
    ''' Works like MarkingEditableCells, but each column is judged by its sample cell, and a column
    ''' with no sample cell is marked not editable.
    ''' </summary>
    Private Sub MarkingEditableColumns(thelist As IEnumerable(Of TableRangeInfo))
        If thelist.Count = 0 Then Exit Sub
        If _editableAreas Is Nothing OrElse _editableAreas.Count = 0 Then Exit Sub
        If _editableAreas.Contains("<ReadOnly>") Then
            _isReadonly = True
            Exit Sub
        End If
        Dim rgeList = GetEditableCoordinate()
        Using e = thelist.GetEnumerator
            While e.MoveNext
                Dim o = e.Current
                For Each colInfo In o.Columns
                    If Not colInfo.SampleCellInfo Is Nothing AndAlso rgeList.Contains(colInfo.SampleCellInfo.CellCoordinate) Then
                        colInfo._editableV45 = True
                    Else
                        colInfo._editableV45 = False
                    End If
                Next
            End While
        End Using
    End Sub


    ''' <summary>
    ''' Returns the workbook's named ranges whose names appear in _editableAreas; listed names that
    ''' the workbook lacks are ignored.
    ''' </summary>
    Private Function GetEditableAreas() As List(Of TXlsNamedRange)
        Dim li As New List(Of TXlsNamedRange)
        If _editableAreas Is Nothing Then Return li
        If _editableAreas.Count = 0 Then Return li
        Using e = _xls.GetNameRanges.GetEnumerator

            While e.MoveNext
                Dim xlsrange = e.Current
                If _editableAreas.Contains(xlsrange.Name) Then
                    li.Add(xlsrange)
                End If
            End While
        End Using
        Return li
    End Function

    ''' <summary>
    ''' Cache of editable cell coordinates, built once by GetEditableCoordinate and reused from then
    ''' on.
    ''' </summary>
    Private _editableCells As List(Of String) = Nothing
    ''' <summary>
    ''' Expands each editable range into one "S{sheet}_R{row}_C{col}" string per cell, which must
    ''' match the CellCoordinate format. Example: sheet 2, rows 3 to 4, columns 1 to 2 gives
    ''' S2_R3_C1, S2_R3_C2, S2_R4_C1 and S2_R4_C2.
    ''' </summary>
    Private Function GetEditableCoordinate() As List(Of String)
        If _editableCells Is Nothing Then
            _editableCells = New List(Of String)
            For Each rge In GetEditableAreas()
                For Sht = rge.Top To rge.Bottom
                    For Col = rge.Left To rge.Right
                        _editableCells.Add(String.Format("S{0}_R{1}_C{2}", rge.SheetIndex, Sht, Col))
                    Next
                Next
            Next
        End If
        Return _editableCells
    End Function

#End Region

#Region "Business Rules"

    ''' <summary>
    ''' Reads rule rows from the workbook range named by _pbfInfo.ValidationRange and does nothing
    ''' when _pbfInfo is missing. Error messages are joined by newlines and passed to
    ''' BusinessRuleStop before warnings are handled. Warnings go to the parent UCBase, or to a
    ''' message box when there is no parent.
    ''' </summary>
    Public Overrides Sub CheckBusinessRules()
        If _pbfInfo Is Nothing Then
            Return
        End If

        Dim BRList = Me.GetXLS(False).ReadValidationRange(_pbfInfo.ValidationRange)
        Dim errors = (From row In BRList Where row.Severity = Csla.Validation.RuleSeverity.Error Select row.GetMessage()).ToArray()
        Dim warnings = (From row In BRList Where row.Severity = Csla.Validation.RuleSeverity.Warning Select row.GetMessage()).ToArray()
        If errors.Count > 0 Then
            Dim strError = String.Join(Environment.NewLine, errors)
            ExceptionThower.BusinessRuleStop(strError)
        End If

        If warnings.Count > 0 Then
            Dim strWarning = String.Join(Environment.NewLine, warnings)
            Dim m = Me.GetParent(Of UCBase)()
            If Not m Is Nothing Then
                m.SendMsg(strWarning)
            Else
                MsgBox.ShowError(strWarning)
            End If

        End If


    End Sub

#End Region

    ''' <summary>
    ''' Runs the queued delete commands through the parent and then clears the queue; without a
    ''' parent the queue is kept. It then sets the data format, serializes the workbook into Data
    ''' and maps the single-cell named ranges into the PFD, returning the result of that mapping.
    ''' </summary>
    Friend Overrides Function ReadUserForm2PFD(pPFD As PFD) As Boolean
        Dim m = Me.GetParent(Of UCBase)()
        If Not m Is Nothing Then
            For Each args In _batchCommands
                m.RunURLCommand(args)
            Next
            _batchCommands.Clear()
        End If
        pPFD._dataFormat = PBFInfoList.GetPBFInfo(pPFD.PbfCode)._formFormat
        pPFD.Data = SerializeXls(Me._xls)
        Return PFD.ReadMappingRanges2PFD(pPFD, _xls.GetSingleNameRange2Dic)

    End Function

    ''' <summary>
    ''' Passes the workbook to FlexelReporter.ConvertXLBFormula2Value; the PFD constructor calls
    ''' this for locked data.
    ''' </summary>
    Friend Overrides Sub BurnDownFormulas()
        FlexelReporter.ConvertXLBFormula2Value(_xls)
    End Sub

#Region "Command and Actions"
    ''' <summary>
    ''' Fills placeholders from InitialDictionary first; if boxed variables remain afterwards, fills
    ''' them from every workbook value returned by GetFormVariables.
    ''' </summary>
    Private Function PrepareCommand(UrlCmd As String, Optional InitialDictionary As Dictionary(Of String, String) = Nothing) As String
        Dim cmdstr = UrlCmd.DecorateWithDictionary(InitialDictionary, False, "")
        Dim boxedVar = cmdstr.GetBoxedVariables(False)
        If boxedVar.Count > 0 Then
            Dim rd = New ExcelReader(GetXLS(False))
            Dim vardic = rd.ReadToDictionary_LowerCaseNameRange(boxedVar)
            cmdstr = cmdstr.DecorateWithDictionary(GetFormVariables, False, "")
        End If
        Return cmdstr
    End Function
    ''' <summary>
    ''' Asks for confirmation when the arguments carry confirmation text. Commands in the
    ''' application's own URL scheme, matched on the original UrlCmd, go to the parent's SendCmd;
    ''' others run as a process. Exceptions are logged and flushed, not rethrown.
    ''' </summary>
    Friend Overrides Sub PrepareAndRunCommand(UrlCmd As String, Optional InitialDictionary As Dictionary(Of String, String) = Nothing)
        Try

            Dim cmd As String = PrepareCommand(UrlCmd, InitialDictionary)
            Dim args = velvatixCmdArgs.NewArgsFromURLLink(cmd)
            If Not String.IsNullOrWhiteSpace(args.GetConfirmationText) Then
                If Not MsgBox.Confirm(args.GetConfirmationText) = DialogResult.OK Then
                    Return
                End If
            End If
            If UrlCmd.MatchesRegExp("^lanletec\:\/\/", True) Then 'if this is an other form command then execute it throught m
                Dim m = Me.GetParent(Of UCBase)()
                If Not m Is Nothing Then
                    m.SendCmd(args, Nothing)
                End If
            Else
                Process_Launcher.Process_Start(cmd)
            End If

        Catch ex As Exception
            TextLogger.Log(ex)
            TextLogger.Flush()
        End Try


    End Sub

    ''' <summary>
    ''' Print, preview, PDF and Word targets go through OutputXls with the form range. The Excel
    ''' targets save the workbook to a timestamped file, then either alert the parent or open the
    ''' file directly. Any other target does nothing.
    ''' </summary>
    Friend Overrides Sub Output(Target As String, info As PBFInfo)
        Select Case Target
            Case "Print", "Report", "Preview", "Pdf", "SaveAsPdf", "Word"
                Dim xls = GetXLS(False)
                xls.OutputXls(Me, info.PbfCode, info.FormRange, Target)
            Case "Excel", "ExcelF"
                Dim outfn = FlexcelRepository.GetReportFileNameWithTimeStamp($"{info.PbfCode}#{info.FormRange}", False)
                GetXLS(False).Save(outfn)
                Dim m = Me.GetParent(Of UCBase)()
                If Not m Is Nothing Then
                    m.Alert(velvatixCmdArgs.NewFileAlert(outfn))
                Else
                    Process_Launcher.Process_Start(outfn)
                End If


        End Select
    End Sub

    ''' <summary>
    ''' Does nothing without a parent UCBase. The argument template is filled from the single-cell
    ''' named ranges, split into parameters and used to read a data table that goes along with the
    ''' command. Patterns are not anchored, so "setting" anywhere in the command takes the first
    ''' branch before the import-style list is checked.
    ''' </summary>
    Friend Overrides Sub PreparedAndRunAction(pAction As PFAInfo, pDataFormId As Integer)
        Dim xls = GetXLS(False)
        Dim m = Me.GetParent(Of UCBase)()
        If Not m Is Nothing Then
            Dim sourceDic = xls.GetSingleNameRange2Dic
            Dim argstr = pAction.MyArgs.DecorateWithDictionary(sourceDic, False, "")
            Dim argsDic = argstr.SplitToParaDic(True)
            Dim xlsReader As New ExcelReader(xls)
            Dim jsonData = xlsReader.ReadToDataTable(argsDic)
            If pAction.MyCommand.MatchesRegExp("setting", True) Then
                argsDic.Merge(sourceDic, True)
                argstr = argsDic.ToParametersString()
                If Not String.IsNullOrEmpty(argstr) Then
                    argstr &= "&"
                End If
                ' Parameters are joined with "&"; "a=1" becomes "a=1&pfaction=…", while empty
                ' arguments get no leading "&".
                argstr &= $"pfaction={pAction.ActionCode}&pbformcode={pAction.PbfCode}&pfdataid={pDataFormId}&pfconfirmation={pAction.Confirmation}"
                m.RunURLCommand(pAction.MyCommand, argstr, String.Empty, jsonData)
            ElseIf pAction.MyCommand.MatchesRegExp("Import|TransferIn|POI|PRHI|SOI|RQHI|JI|MI|ADHI|WOI|UserForm|PBSFORM", True) Then
                If Not String.IsNullOrEmpty(argstr) Then
                    argstr &= "&"
                End If
                argstr &= $"pfaction={pAction.ActionCode}&pbformcode={pAction.PbfCode}&pfdataid={pDataFormId}&pfconfirmation={pAction.Confirmation}"
                m.RunURLCommand(pAction.MyCommand, argstr, String.Empty, jsonData)
            Else
                ' Only this last branch asks for confirmation and calls MarkingPFD after running
                ' the command.
                If pAction.NeedConfirmation Then
                    Dim reply = MsgBox.Confirm(pAction.Confirmation)
                    If reply <> DialogResult.OK Then
                        Return
                    End If

                End If
                m.RunURLCommand(pAction.MyCommand, argstr, String.Empty, jsonData)
                pAction.MarkingPFD(pDataFormId)
            End If


        End If
    End Sub

#End Region


End Class
End Namespace
