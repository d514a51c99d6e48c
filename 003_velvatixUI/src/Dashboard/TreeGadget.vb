' Shows a DataTable as a DevExpress tree list on a dashboard gadget and persists its settings as
' XML. LoadGadget and RefreshGadget read the data, bind it, and reapply layout, decoration and
' column editing. Check, focus, double-click, action-column and context-menu events turn the
' clicked or checked rows into dictionaries or command strings and pass them to
' PrepareAndRunCommand. Parent nodes can show summed leaf values in chosen columns. The fields
' below hold the settings that SaveSettingsToXML writes and RestoreSettingFromXML reads back.
Imports System.Xml.Linq
Imports System.Text.RegularExpressions
Imports DevExpress.Utils
Imports DevExpress.XtraTreeList.Columns
Imports DevExpress.XtraTreeList.Menu
Imports DevExpress.XtraTreeList.Nodes
Imports DevExpress.XtraTreeList.Nodes.Operations
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Repository
Imports velvatix.Helper
Imports DevExpress.Utils.Menu
Imports System.Drawing
Imports velvatix.UI.Extensions

Namespace Dashboard
Public Class TreeGadget
    Inherits UCGadget

    ''' <summary>
    ''' Blank means read-only. "&lt;All&gt;" makes the whole tree editable. Otherwise it lists field
    ''' names separated by comma, pipe or semicolon, as parsed in SetupEditableColumns.
    ''' </summary>
    Friend _editableColumns As String = String.Empty
    Dim _treeLayout As String = String.Empty
    Const _showFindPanelText As String = "_showFindPanel"
    Dim _showFindPanel As Boolean = False
    Const _treeStateText As String = "_treeState"
    Dim _treeState As String = String.Empty
    ''' <summary>
    ''' True while LoadDataToGrid binds data and restores tree state, so FocusedNodeChanged does not
    ''' fire the selection command during that time.
    ''' </summary>
    Dim _isLoading As Boolean = False

    ''' <summary>
    ''' Field names whose parent-node cells show the sum of their leaf descendants instead of their
    ''' own value.
    ''' </summary>
    Dim _sumColumns As New List(Of String)
#Region "Grid Level Style"
    Public Property LevelAppearances As New List(Of AppearanceObject)

    Private Sub TreeList1_NodeCellStyle(ByVal sender As Object, ByVal e As DevExpress.XtraTreeList.GetCustomNodeCellStyleEventArgs) Handles TreeList1.NodeCellStyle
        Dim lv = e.Node.Level
        ' The appearance is chosen by node depth. With two appearances, level 0 and level 1 nodes
        ' are styled and deeper nodes keep the default look.
        If lv < LevelAppearances.Count Then
            e.Appearance.AssignInternal(LevelAppearances(lv))
        End If

    End Sub

#End Region
    Protected Overrides Function SaveSettingsToXML() As XElement
        Dim res As XElement = MyBase.SaveSettingsToXML()
        '-- save treeList1 setting
        _showFindPanel = TreeList1.OptionsFind.AlwaysVisible
        res.SetElementValue(_showFindPanelText, _showFindPanel)

        '-------Save Grid Layout
        _treeLayout = TreeList1.SaveLayoutToString
        ' The layout string is compressed before storing. RestoreSettingFromXML decompresses it
        ' before use.
        Dim treeLayoutStr = Compressor.Compress(_treeLayout)
        res.SetElementValue("_treeLayout", treeLayoutStr)

        '------ Save Level Appearance Cfg
        Dim _child As XElement = New XElement(XName.Get("LevelAppearances", ""))
        _child.Add(From _appearance As AppearanceObject In LevelAppearances
                 Select <itm><%= _appearance.SaveAppearanceToString(GadgetID) %></itm>
                  )
        res.Add(_child)
        ' ---- Save Action Columns Setting
        _child = New XElement(XName.Get("ActionColumns", ""))
        _child.Add(From _action As BO.Forms.ColumnURLCommand In ActionColumns Select _action.SaveToXml)
        res.Add(_child)

        '------ Save Tree State
        _treeState = TreeListViewState.SaveTreeStateToString(TreeList1)
        res.SetElementValue(_treeStateText, _treeState)
        '-save sumColumns
        res.SetElementValue("_sumColumns", _sumColumns.ConvertToParameter("", ",", ""))
        '-- save editable columns
        res.SetElementValue("_editableColumns", _editableColumns)
        Return res
    End Function

    Protected Overrides Sub RestoreSettingFromXML(ByVal xmlStr As String)
        ' The values below are read from _settings after the base call. A missing element gives
        ' Nothing, and Nz replaces it with the default passed.
        MyBase.RestoreSettingFromXML(xmlStr)
        '---restore general setting
        _showFindPanel = Nz(_settings.Descendants(XName.Get(_showFindPanelText)).Value, False)

        '- restore treelayout
        Dim treeLayoutStr As String = Nz(_settings.Descendants(XName.Get("_treeLayout")).Value, String.Empty)
        _treeLayout = Compressor.Decompress(treeLayoutStr)
        Dim me_sumColumns = Nz(_settings.Descendants(XName.Get("_sumColumns")).Value, String.Empty)
        ' When the stored value is empty, the current sum-column list is kept unchanged.
        If Not String.IsNullOrEmpty(me_sumColumns) Then _sumColumns = me_sumColumns.Split(CChar(",")).ToList

        '------------Restore Appearance
        LevelAppearances.Clear()

        Dim _levelAppearanceElm As IEnumerable(Of XElement) = _settings.Descendants(XName.Get("LevelAppearances"))
        ' Each non-blank itm becomes the next level appearance in document order. A blank item is
        ' skipped, not kept as a placeholder.
        For Each aItm In _levelAppearanceElm.Descendants(XName.Get("itm"))
            Dim aText As String = Nz(aItm.Value, String.Empty)
            If Not String.IsNullOrWhiteSpace(aText) Then
                Dim _ap As DevExpress.Utils.AppearanceObject = aText.RestoreAppearance
                LevelAppearances.Add(_ap)
            End If
        Next
        ActionColumns.Clear()
        Dim _actionElms As IEnumerable(Of XElement) = _settings.Descendants(XName.Get("ActionColumns"))
        For Each _aElm In _settings.Descendants(XName.Get("ColumnCmd"))
            If _aElm Is Nothing Then Continue For
            Dim _actionColumn As BO.Forms.ColumnURLCommand = BO.Forms.ColumnURLCommand.RestoreFromXML(_aElm)
            ActionColumns.Add(_actionColumn)
        Next
        '=========Restore EditableColumns
        _editableColumns = Nz(_settings.Descendants(XName.Get("_editableColumns")).Value, String.Empty)
        '====restore TreeState
        _treeState = Nz(_settings.Descendants(XName.Get(_treeStateText)).Value, String.Empty)
        ' The saved tree state is applied to the control now and read again by LoadDataToGrid
        ' after each data bind.
        TreeListViewState.LoadTreeStateFromString(TreeList1, _treeState)
    End Sub

    Protected Overrides Sub AfterLoadSettingsOptions()
        MyBase.AfterLoadSettingsOptions()
        Try
            TreeList1.OptionsBehavior.EnableFiltering = True
            TreeList1.OptionsFilter.FilterMode = DevExpress.XtraTreeList.FilterMode.Extended
        Catch ex As Exception
            Dim aex As Exception = ex
        End Try
    End Sub

    ''' <summary>
    ''' A blank id gives the gadget a newly generated id and marks it as new. Either way the control
    ''' name is "G" plus the id, for example "G42" for id "42".
    ''' </summary>
    Sub New(ByVal id As String)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        If String.IsNullOrWhiteSpace(id) Then
            _gadgetID = Guid.NewGuid.GetHashCode
            _isNew = True
        Else
            _gadgetID = id
            _isNew = False
        End If

        Me.Name = String.Format("G{0}", _gadgetID)
    End Sub
    ''' <summary>
    ''' The order matters. Data binding auto-creates the columns, and the saved layout is applied
    ''' over them. DecorateGadget then adds any missing action columns. Editing is configured last
    ''' because LoadDataToGrid forces the tree read-only.
    ''' </summary>
    Public Overrides Sub LoadGadget()
        Try
            Me.Cursor = Cursors.WaitCursor
            ' Settings are read by gadget id only when none are loaded yet.
            If _settings Is Nothing Then ReadGadgetSettingFromRFMSC(GadgetID)

            GadgetRootPanel.BorderStyle = _borderStyle
            LoadDataToGrid()
            TreeList1.LoadFromString(_treeLayout)

            DecorateGadget()
            TreeList1.Translate
            SetupEditableColumns()
        Catch ex As Exception
            TextLogger.Log(ex)
            SendMsg(ex)
        End Try
        ' The cursor is reset after the Try block, so it also returns to the arrow after an error.
        Me.Cursor = Cursors.Arrow
    End Sub

    ''' <summary>
    ''' Reloads data and re-translates without reapplying the saved layout or the decoration.
    ''' Editing is set up again because the reload turned it off.
    ''' </summary>
    Public Overrides Sub RefreshGadget()
        Try
            Me.Cursor = Cursors.WaitCursor
            MyBase.RefreshGadget()
            LoadDataToGrid()
            TreeList1.Translate
            SetupEditableColumns()
        Catch ex As Exception
            TextLogger.Log(ex)
            SendMsg(ex)
        End Try
        Me.Cursor = Cursors.Arrow
    End Sub
    ''' <summary>
    ''' Editing is off for a blank setting. "&lt;All&gt;" is matched ignoring case and leaves each
    ''' column's own AllowEdit as it is. Any other value enables only the listed columns. For
    ''' example, "Qty|Price" lets only the columns whose FieldName is exactly Qty or Price be
    ''' edited.
    ''' </summary>
    Private Sub SetupEditableColumns()
        '------ Setup Readonly Columns
        If String.IsNullOrWhiteSpace(_editableColumns) Then
            TreeList1.OptionsBehavior.Editable = False
            Return
        End If
        If _editableColumns.Equals("<All>", StringComparison.OrdinalIgnoreCase) Then
            TreeList1.OptionsBehavior.Editable = True
            Return
        End If
        Dim lsEditableColumns As List(Of String) = _editableColumns.
                Split(CChar(","), CChar("|"), CChar(";")).
                Where(Function(_name) Not String.IsNullOrWhiteSpace(_name)).ToList
        ' A value made only of separators, such as ",;", yields no names and leaves the tree
        ' read-only.
        If lsEditableColumns.Count > 0 Then
            TreeList1.OptionsBehavior.Editable = True
            For Each aCol As DevExpress.XtraTreeList.Columns.TreeListColumn In TreeList1.Columns
                If lsEditableColumns.Contains(aCol.FieldName) Then
                    aCol.OptionsColumn.AllowEdit = True
                Else
                    aCol.OptionsColumn.AllowEdit = False
                End If
            Next
        Else
            TreeList1.OptionsBehavior.Editable = False
        End If

    End Sub
    Private Sub LoadDataToGrid()
        TreeList1.OptionsBehavior.Editable = False
        Dim aTable As DataTable
        ' The query-definition path is used only when no template is set and a query id exists.
        ' Every other case reads the gadget's DataRange.
        If String.IsNullOrWhiteSpace(_template) AndAlso Not String.IsNullOrEmpty(_qdID) Then
            aTable = ReadQDData()
        Else
            aTable = ReadData(Me.DataRange, True)
        End If

        ' When no table comes back, the previous data source stays bound, but the tree is already
        ' read-only.
        If Not aTable Is Nothing Then
            _isLoading = True
            TreeList1.OptionsBehavior.AutoPopulateColumns = True
            TreeList1.DataSource = aTable
            ' Restoring the tree state gives the key of the previously selected item, if any. The
            ' selection command then runs once for that node, after _isLoading is cleared.
            Dim treeSelectedItem = TreeListViewState.LoadTreeStateFromString(TreeList1, _treeState)

            _isLoading = False
            If treeSelectedItem IsNot Nothing Then
                RunSelectChangedCommand(TreeList1.FindNodeByKeyID(treeSelectedItem))
            End If
        End If
    End Sub
    ''' <summary>
    ''' Applies display options and makes sure each action command has a hyperlink column.
    ''' </summary>
    Private Sub DecorateGadget()
        TreeList1.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        TreeList1.OptionsMenu.EnableFooterMenu = True
        TreeList1.OptionsMenu.EnableColumnMenu = True
        TreeList1.OptionsView.AllowHtmlDrawHeaders = True
        TreeList1.OptionsFind.AlwaysVisible = _showFindPanel
        TreeList1.OptionsFind.AllowFindPanel = _showFindPanel

        Dim aColumn As DevExpress.XtraTreeList.Columns.TreeListColumn
        ' Commands without an Id are skipped. A column that already exists under the command's Id
        ' is left as it is, so repeated calls do not add duplicate columns.
        For Each aCmd As BO.Forms.ColumnURLCommand In Me.ActionColumns
            If String.IsNullOrEmpty(aCmd.Id) Then
                Continue For
            Else
                aColumn = TreeList1.Columns.ColumnByName(aCmd.Id)
                If aColumn Is Nothing Then
                    aColumn = TreeList1.Columns.Add()
                    aColumn.Name = aCmd.Id
                    aColumn.Caption = aCmd.Header
                    ' ActionClicked identifies action columns by this Tag.
                    aColumn.Tag = aCmd
                    aColumn.ToolTip = aCmd.ToolTips
                    Dim aEditor As New DevExpress.XtraEditors.Repository.RepositoryItemHyperLinkEdit
                    aEditor.Image = aCmd.Image
                    ' SingleClick lets one mouse click on the link image trigger ActionClicked.
                    aEditor.SingleClick = True
                    aEditor.ImageAlignment = DevExpress.Utils.HorzAlignment.Center
                    aColumn.ColumnEdit = aEditor
                    aColumn.Visible = True
                End If

            End If
        Next

    End Sub
    ''' <summary>
    ''' Fills pArgs._bo with copies of tree rows plus a Selector flag. If the tree is not bound to a
    ''' DataTable, pArgs is left untouched.
    ''' </summary>
    Friend Overrides Sub AssignDataSourceToCmdArgs(ByVal pArgs As velvatixCmdArgs)
        If pArgs Is Nothing Then Return

        Dim aTable As DataTable = TryCast(TreeList1.DataSource, DataTable)
        If aTable Is Nothing Then Return
        ' Clone copies the columns but no rows. Rows are imported below according to the range
        ' value.
        Dim bTable As DataTable = aTable.Clone
        If Not BO.DataTableExtensions.myColumns(bTable).ContainsKey("Selector") AndAlso Not "Selector".IsReservedWord Then
            bTable.Columns.Add(New DataColumn("Selector"))
        End If

        Dim range As String = pArgs.GetValueByKey("range", String.Empty)
        ' "Y" or "Selected" send only checked rows, with Selector "1". "N", "UnSelected" or "0"
        ' send only unchecked rows, with Selector "0". Any other value, including empty, sends
        ' every row, with Selector "1" or "0".
        If range.MatchesRegExp("^Y$|^Selected$", True) Then
            TextLogger.Debug("Select only checked nodes from grid")
            ' With three bound nodes and one of them checked, this branch yields one row. The
            ' final branch yields three rows, one with Selector "1" and two with "0".
            For Each aNode As DevExpress.XtraTreeList.Nodes.TreeListNode In TreeList1.GetAllCheckedNodes
                Dim dataRowView As DataRowView = TryCast(TreeList1.GetDataRecordByNode(aNode), DataRowView)
                If dataRowView IsNot Nothing Then
                    bTable.ImportRow(dataRowView.Row)
                    bTable.Rows(bTable.Rows.Count - 1).Item("Selector") = "1"
                End If
            Next
        ElseIf range.MatchesRegExp("^N$|^UnSelected$|^0$", True) Then
            TextLogger.Debug("Select unchecked nodes from tree")
            ' NodesIterator visits every node in the tree, including nodes under collapsed
            ' parents.
            TreeList1.NodesIterator.DoOperation(
                Sub(node)
                    Dim dataRowView As DataRowView = TryCast(TreeList1.GetDataRecordByNode(node), DataRowView)
                    If Not (node.Checked) Then
                        If dataRowView IsNot Nothing Then
                            bTable.ImportRow(dataRowView.Row)
                            bTable.Rows(bTable.Rows.Count - 1).Item("Selector") = "0"
                        End If

                    End If
                End Sub)
        Else
            TextLogger.Debug("Select all nodes from tree")
            TreeList1.NodesIterator.DoOperation(
                Sub(node)
                    Dim dataRowView As DataRowView = TryCast(TreeList1.GetDataRecordByNode(node), DataRowView)
                    If node.Checked Then
                        If dataRowView IsNot Nothing Then
                            bTable.ImportRow(dataRowView.Row)
                            bTable.Rows(bTable.Rows.Count - 1).Item("Selector") = "1"
                        End If
                    Else
                        If dataRowView IsNot Nothing Then
                            bTable.ImportRow(dataRowView.Row)
                            bTable.Rows(bTable.Rows.Count - 1).Item("Selector") = "0"
                        End If
                    End If
                End Sub)
        End If
        ' The result table is named after the gadget's code.
        bTable.TableName = GadgetCode
        pArgs._bo = bTable
    End Sub
    Public Overrides Sub RouteCommand(ByVal cmd As String)
        Try
            Select Case cmd
                Case "cmnResetLayout"
                    _treeLayout = String.Empty
                    ' Loading an empty layout string is how the tree's customized layout is reset.
                    TreeList1.LoadFromString(_treeLayout)
                Case "cmnDrillDown"
                    SendMsg("Drill currently is not supported in this version.")
                Case Else
                    MyBase.RouteCommand(cmd)
            End Select
        Catch ex As Exception
            ' Errors from any command, including those passed to the base class, are reported
            ' through SendMsg.
            SendMsg(ex)
        End Try
    End Sub

    Private Sub TreeGadget_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Applies the stored layout when the control first loads. LoadGadget applies it again
        ' after data binding.
        TreeList1.LoadFromString(_treeLayout)
    End Sub

    Private Sub TreeList1_PopupMenuShowing(sender As Object, e As DevExpress.XtraTreeList.PopupMenuShowingEventArgs) Handles TreeList1.PopupMenuShowing
        TreeList_PopupMenuShowing(sender, e)
    End Sub

    Public Function ContainsSumColumn(ByVal col As String) As Boolean
        Return _sumColumns.Contains(col)
    End Function
    ''' <summary>
    ''' Empty names and duplicates are ignored. The tree is repainted only when the list actually
    ''' changes.
    ''' </summary>
    Public Sub AddSumColumn(ByVal aColumnName As String)
        If Not String.IsNullOrEmpty(aColumnName) AndAlso Not _sumColumns.Contains(aColumnName) Then
            _sumColumns.Add(aColumnName)
            CalculateColumn(aColumnName)
        End If
    End Sub

    Public Sub RemoveSumColumn(ByVal aColumnName As String)
        If _sumColumns.Contains(aColumnName) Then
            _sumColumns.Remove(aColumnName)
            CalculateColumn(aColumnName)
        End If
    End Sub

    ''' <summary>
    ''' The column name is not used. Refreshing the whole tree makes GetNodeDisplayValue recompute
    ''' every summed cell.
    ''' </summary>
    Private Sub CalculateColumn(ByVal aColumnName As String)
        TreeList1.Refresh()
    End Sub
    ''' <summary>
    ''' Recursive. A leaf returns its own cell value converted to Decimal. A parent returns the sum
    ''' over its leaves, and its own value is ignored. Example: a parent with children 2 and 3,
    ''' where 3 has children 1 and 4, gives 2 + (1 + 4) = 7.
    ''' </summary>
    Private Function GetNodeSummary(ByVal node As TreeListNode, ByVal column As TreeListColumn) As Decimal
        If node.Nodes Is Nothing OrElse node.Nodes.Count = 0 Then
            Return node(column).ToString().ToDecimal()
        Else
            Dim total As Decimal
            For Each item As TreeListNode In node.Nodes
                total += GetNodeSummary(item, column)
            Next item
            Return total
        End If
    End Function

    ''' <summary>
    ''' Only the displayed text of parent nodes in sum columns is replaced. The bound data stays
    ''' unchanged, and leaf cells show their own values.
    ''' </summary>
    Private Sub TreeList1_GetNodeDisplayValue(ByVal sender As Object, ByVal e As DevExpress.XtraTreeList.GetNodeDisplayValueEventArgs) Handles TreeList1.GetNodeDisplayValue
        If e.Node.Nodes Is Nothing OrElse e.Node.Nodes.Count = 0 Then Return
        If _sumColumns.Contains(e.Column.FieldName) Then
            e.Value = GetNodeSummary(e.Node, e.Column)
        End If
    End Sub


    ''' <summary>
    ''' Checking always switches between two states. A node that was Unchecked or Indeterminate
    ''' becomes Checked, and a Checked node becomes Unchecked.
    ''' </summary>
    Private Sub OnTreeListBeforeCheckNode(ByVal sender As Object, ByVal e As DevExpress.XtraTreeList.CheckNodeEventArgs) Handles TreeList1.BeforeCheckNode
        If e.PrevState = CheckState.Checked Then
            e.State = CheckState.Unchecked
        Else
            e.State = CheckState.Checked
        End If
    End Sub
    Private Sub TreeList1_AfterCheckNode(sender As Object, e As DevExpress.XtraTreeList.NodeEventArgs) Handles TreeList1.AfterCheckNode
        RunMultiCheckedCommand()
    End Sub
    ''' <summary>
    ''' Runs the select command only when one is set and at least one node is checked. "[checked]"
    ''' is replaced by the checked nodes' key values joined with pipes, for example "5|9" for keys 5
    ''' and 9.
    ''' </summary>
    Private Sub RunMultiCheckedCommand()
        If Not String.IsNullOrWhiteSpace(_selectCommand) Then
            Dim checkedNodes As List(Of TreeListNode) = TreeList1.GetAllCheckedNodes()
            Dim replaceText As String = "!"
            If checkedNodes.Count > 0 Then
                Dim cmd As String = _selectCommand
                If _selectCommand.MatchesRegExp("\[checked\]", True) Then
                    replaceText = String.Join("|", checkedNodes.Select(
                                                      Function(node) StrUtilities.Nz(node.GetValue(TreeList1.KeyFieldName), String.Empty)).ToArray)
                    cmd = Regex.Replace(_selectCommand, "\[checked\]", replaceText)
                End If
                '-------Check if there is delay column
                Dim pArgs As velvatixCmdArgs = velvatixCmdArgs.NewArgsFromURLLink(cmd)
                ' Any argument value in box brackets names a column. It is replaced by that
                ' column's distinct values from the checked rows, joined with pipes. For example,
                ' "[Region]" with rows East, East and West becomes "East|West". If no checked row
                ' has that column, the bracketed text stays as it is.
                For Each aValue In pArgs.GetNonEmptyDictionary.Values
                    If aValue.InsideBoxBracket Then
                        Dim dColumn As String = aValue.RemoveBoxBracket
                        Dim lsGrid As New List(Of String)
                        For Each node In TreeList1.GetAllCheckedNodes
                            Dim aRow = TreeList1.GetDataRecordByNode(node)
                            If aRow IsNot Nothing Then
                                Dim dict As Dictionary(Of String, String) = BO.BOFactory.Obj2Dictionary(aRow)
                                If dict.ContainsKey(dColumn) Then
                                    If Not lsGrid.Contains(dict(dColumn)) Then lsGrid.Add(dict(dColumn))
                                End If
                            End If
                        Next node
                        If lsGrid.Count > 0 Then
                            Dim gText As String = String.Join("|", lsGrid.ToArray)
                            cmd = cmd.Replace(aValue, gText)
                        End If
                    End If
                Next
                PrepareAndRunCommand(cmd, Nothing)
            End If
        End If

    End Sub
    ''' <summary>
    ''' Skipped during loading, before settings exist, or when the tree is empty.
    ''' </summary>
    Private Sub TreeList1_FocusedNodeChanged(sender As Object, e As DevExpress.XtraTreeList.FocusedNodeChangedEventArgs) Handles TreeList1.FocusedNodeChanged
        If _isLoading Then Return
        If _settings Is Nothing Then Return
        If TreeList1 Is Nothing OrElse TreeList1.Nodes.Count = 0 Then Return
        RunSelectChangedCommand(e.Node)
    End Sub
    ''' <summary>
    ''' Passes the node's row as a dictionary, plus FocusedColumn and FocusedValue taken from the
    ''' tree's focused column and node. FocusedValue is the display text, not the raw value.
    ''' </summary>
    Private Sub RunSelectChangedCommand(ByVal selectedNode As DevExpress.XtraTreeList.Nodes.TreeListNode)
        If selectedNode Is Nothing Then Return
        If Not String.IsNullOrWhiteSpace(_selectionChangedCommand) Then
            Dim focusedRow = TreeList1.GetDataRecordByNode(selectedNode)
            If focusedRow Is Nothing Then Return
            Dim aDict As Dictionary(Of String, String) = BO.BOFactory.Obj2Dictionary(focusedRow)

            If TreeList1.FocusedColumn IsNot Nothing Then
                aDict.InsertUpdate("FocusedColumn", TreeList1.FocusedColumn.FieldName)
                If TreeList1.FocusedNode IsNot Nothing Then
                    aDict.InsertUpdate("FocusedValue", DNz(TreeList1.FocusedNode.GetDisplayText(TreeList1.FocusedColumn), String.Empty))
                End If
            End If
            PrepareAndRunCommand(_selectionChangedCommand, aDict)
        End If
    End Sub
    ''' <summary>
    ''' Handles double-clicks on a node outside any cell. Double-clicks on cells are handled by
    ''' GridView1_DoubleClick.
    ''' </summary>
    Private Sub TreeList1_DoubleClick(sender As Object, e As MouseEventArgs) Handles TreeList1.MouseDoubleClick
        If Not String.IsNullOrWhiteSpace(_doubleClickCommand) Then
            Dim hitInfo As DevExpress.XtraTreeList.TreeListHitInfo = TreeList1.CalcHitInfo(e.Location)
            If hitInfo.Node IsNot Nothing AndAlso hitInfo.HitInfoType <> DevExpress.XtraTreeList.HitInfoType.Cell Then
                Dim focusedRow = TreeList1.GetDataRecordByNode(hitInfo.Node)
                If focusedRow Is Nothing Then Return
                Dim aDict As Dictionary(Of String, String) = BO.BOFactory.Obj2Dictionary(focusedRow)
                PrepareAndRunCommand(_doubleClickCommand, aDict)
            End If
        End If
    End Sub
    ''' <summary>
    ''' A double-click on a column header best-fits the visible columns. A double-click on a cell
    ''' runs the double-click command with the row dictionary and focus keys.
    ''' </summary>
    Private Sub GridView1_DoubleClick(sender As Object, e As EventArgs) Handles TreeList1.DoubleClick
        Dim _e As DXMouseEventArgs = TryCast(e, DXMouseEventArgs)
        If _e Is Nothing Then Return
        Dim hitInfo As DevExpress.XtraTreeList.TreeListHitInfo = TreeList1.CalcHitInfo(_e.Location)
        If hitInfo Is Nothing Then Return
        If hitInfo.HitInfoType = DevExpress.XtraTreeList.HitInfoType.Column Then
            TreeList1.BestFitVisibleOnly = True
            TreeList1.BestFitColumns(True)
        ElseIf hitInfo.HitInfoType = DevExpress.XtraTreeList.HitInfoType.Cell Then
            Dim focusedRow = TreeList1.GetDataRecordByNode(hitInfo.Node)
            If focusedRow Is Nothing Then Return
            Dim aDict As Dictionary(Of String, String) = BO.BOFactory.Obj2Dictionary(focusedRow)
            If TreeList1.FocusedColumn IsNot Nothing Then
                aDict.InsertUpdate("FocusedColumn", TreeList1.FocusedColumn.FieldName)
                If TreeList1.FocusedNode IsNot Nothing Then
                    aDict.InsertUpdate("FocusedValue", DNz(TreeList1.FocusedNode.GetDisplayText(TreeList1.FocusedColumn), String.Empty))
                End If

            End If
            PrepareAndRunCommand(_doubleClickCommand, aDict)
        End If

    End Sub

    ''' <summary>
    ''' Provide property access to Action Columns Array
    ''' </summary>
    ''' <remarks>
    ''' Since this collection may be apply into different content such as Grid or Pivot Grid. It is created
    ''' virtually and located in the place using it.
    ''' </remarks>
    Public ReadOnly Property ActionColumns As List(Of BO.Forms.ColumnURLCommand)
        Get
            ' The list is created on first access, so callers never receive Nothing.
            If _actionColumns Is Nothing Then
                _actionColumns = New List(Of BO.Forms.ColumnURLCommand)
            End If
            Return _actionColumns
        End Get
    End Property
    Dim _actionColumns As List(Of BO.Forms.ColumnURLCommand)
    ''' <summary>
    ''' Handle when any action column be clicked
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ActionClicked(sender As Object, e As MouseEventArgs) Handles TreeList1.MouseClick
        Try
            Dim hitInfo As DevExpress.XtraTreeList.TreeListHitInfo = TreeList1.CalcHitInfo(e.Location)
            Dim aColumn As DevExpress.XtraTreeList.Columns.TreeListColumn = hitInfo.Column
            Dim aNode As DevExpress.XtraTreeList.Nodes.TreeListNode = hitInfo.Node
            ' Only clicks on a node in a column carrying a ColumnURLCommand Tag go further.
            ' DecorateGadget sets that Tag on action columns.
            If aColumn Is Nothing OrElse aColumn.Tag Is Nothing OrElse aNode Is Nothing Then
                Return
            Else
                Dim textCmd As BO.Forms.ColumnURLCommand = TryCast(aColumn.Tag, BO.Forms.ColumnURLCommand)
                If textCmd IsNot Nothing Then
                    Dim aDict As Dictionary(Of String, String) = BO.BOFactory.Obj2Dictionary(TreeList1.GetDataRecordByNode(aNode))
                    If TreeList1.FocusedColumn IsNot Nothing Then
                        aDict.InsertUpdate("FocusedColumn", TreeList1.FocusedColumn.FieldName)
                        If TreeList1.FocusedNode IsNot Nothing Then
                            aDict.InsertUpdate("FocusedValue", DNz(TreeList1.FocusedNode.GetDisplayText(TreeList1.FocusedColumn), String.Empty))
                        End If

                    End If
                    Dim urlCommand As String = textCmd.UrlCommand
                    Dim confirmation As String = textCmd.Confirmation
                    If Not String.IsNullOrWhiteSpace(confirmation) Then
                        ' The confirmation text is filled with the row's values before it is
                        ' shown. Anything other than OK cancels the command.
                        If MsgBox.Confirm(confirmation.DecorateWithDictionary(aDict, False, "")) <> Windows.Forms.DialogResult.OK Then
                            Return
                        End If

                    End If
                    If Not String.IsNullOrEmpty(urlCommand) Then
                        PrepareAndRunCommand(urlCommand, aDict)
                    End If

                End If
            End If
        Catch ex As Exception
            ' Errors are logged and also shown to the user as an alert on this control.
            TextLogger.Log(ex)
            ControlExtensions.AlertError(Me, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Provide the cell Menu by right Click
    ''' </summary>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Public Sub AddCellMenu(ByVal e As DevExpress.XtraTreeList.PopupMenuShowingEventArgs)
        ' Builds a dictionary of the right-clicked row. This dictionary feeds the drill-down
        ' items, which are appended to the menu before the picture, template and print items.
        Dim grd As DevExpress.XtraTreeList.TreeList = e.Menu.TreeList
        Dim hi As DevExpress.XtraTreeList.TreeListHitInfo = grd.CalcHitInfo(e.Point)
        Dim aDict As Dictionary(Of String, String) = Nothing
        If hi IsNot Nothing AndAlso hi.Node IsNot Nothing Then
            Dim aNode As DevExpress.XtraTreeList.Nodes.TreeListNode = hi.Node
            Dim aRow = grd.GetDataRecordByNode(aNode)
            If aRow IsNot Nothing Then
                aDict = BO.BOFactory.Obj2Dictionary(aRow)
            End If

            If grd.FocusedColumn IsNot Nothing Then
                aDict.InsertUpdate("FocusedColumn", grd.FocusedColumn.FieldName)
                If grd.FocusedNode IsNot Nothing Then
                    aDict.InsertUpdate("FocusedValue", DNz(grd.FocusedNode.GetDisplayText(grd.FocusedColumn), String.Empty))
                End If

            End If
        End If

        If DrillDownCommands.Count > 0 Then
            For Each _item As DevExpress.Utils.Menu.DXMenuItem In CreateDrillDownMenus(aDict)
                DirectCast(e.Menu, DevExpress.Utils.Menu.DXSubMenuItem).Items.Add(_item)
            Next
        End If
        Dim onColumn As TreeListColumn = hi.Column
        ' The upload-picture item is offered only for cells edited with riGraphicsEdit that hold a
        ' value. That value is passed to the menu item as text.
        If onColumn IsNot Nothing AndAlso onColumn.ColumnEdit IsNot Nothing _
                AndAlso TypeOf onColumn.ColumnEdit Is velvatix.UI.Controls.riGraphicsEdit Then
            Dim _value = hi.Node.GetValue(onColumn)
            If _value IsNot Nothing Then
                Dim _uploadPictureItem As DXMenuItem = CreateUploadPictureMenu(_value.ToString)
                DirectCast(e.Menu, DevExpress.Utils.Menu.DXSubMenuItem).Items.Add(_uploadPictureItem)
            End If
        End If
        '=============== Add Open Template Menu if have
        Dim tpItem As DevExpress.Utils.Menu.DXMenuItem = CreateOpenTemplateMenu()
        If tpItem IsNot Nothing Then DirectCast(e.Menu, DevExpress.Utils.Menu.DXSubMenuItem).Items.Add(tpItem)
        '------ add print cmd
        Dim printItem As New DXMenuItem(ResStr("Print"), (Sub() PrintControl(TreeList1, GadgetID)), BO.ResourceProxy.GetImg("miniPrint", Nothing))
        DirectCast(e.Menu, DevExpress.Utils.Menu.DXSubMenuItem).Items.Add(printItem)
    End Sub

End Class
End Namespace
