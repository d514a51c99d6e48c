' Binds a form's table range to a DevExpress TreeList and passes edits, deletions, focus changes
' and action-link clicks on to the enclosing UserForm. Instances come only from CreateTree, and
' the Load handler reads MyGridInfo to bind data, attach per-column editors and expand every node,
' so MyGridInfo must be set before the control loads. SaveSettings writes layout, commands,
' popups, sum columns, action columns and level appearances to an XElement, and RestoreSettings
' reads back the same element names. SettingsAfterRestoring then applies editability, puts
' ColumnInfo into column tags and creates the action columns. A column's Tag holds either a
' ColumnInfo, read by validation, or a ColumnURLCommand, read by action clicks.
Imports DevExpress.XtraTreeList
Imports DevExpress.XtraTreeList.Columns
Imports DevExpress.XtraTreeList.Nodes
Imports velvatix.BO.Forms
Imports DevExpress.XtraEditors.Container
Imports velvatix.UI.Extensions
Imports velvatix.Helper
Imports velvatix.Helper.Context
Imports velvatix.BO

Namespace Forms
Partial Public Class velvatixTreeList
    Inherits velvatixEditor
    Implements ITabularControl


    ''' <summary>
    ''' Range description behind MyGridInfo; Load, validation, settings and every command handler
    ''' read it without a null check, so only GetValueID tolerates it being unset.
    ''' </summary>
    Private _myGridInfo As TableRangeInfo
    ''' <summary>
    ''' Popup width, height and layout per column field name, filled by SavePopupSettings and
    ''' RestoreSettings, written as popup elements and applied to popup editors during
    ''' RestoreSettings.
    ''' </summary>
    Private columnPopups As New Dictionary(Of String, PopupSetting)
    ''' <summary>
    ''' Field names whose parent nodes show the total of their leaf values instead of their own
    ''' value and cannot be edited on parent nodes.
    ''' </summary>
    Private _sumColumns As New List(Of String)

    ''' <summary>
    ''' Private so that every instance comes from CreateTree, which sets MyGridInfo before the Load
    ''' handler needs it.
    ''' </summary>
    Private Sub New()
        InitializeComponent()
    End Sub

    Public Property MyGridInfo() As TableRangeInfo
        Get
            Return _myGridInfo
        End Get
        Set(ByVal value As TableRangeInfo)
            _myGridInfo = value
        End Set
    End Property

    ''' <summary>
    ''' The range name identifies this control in saved settings and is also the key passed when
    ''' level appearances are saved; with no range info the type name is used.
    ''' </summary>
    Public Overrides Function GetValueID() As String
        If MyGridInfo IsNot Nothing Then
            Return MyGridInfo._nameRange
        Else
            Return Me.GetType.ToString
        End If
    End Function

    ''' <summary>
    ''' Returns Nothing when info is Nothing. The control name is "tre" plus the range name, so a
    ''' range "Orders" gives "treOrders"; with no range name Nz falls back to info.Name(). The
    ''' filter panel and row indicator are hidden, and any column sort is cleared so node order
    ''' follows the data source.
    ''' </summary>
    Public Shared Function CreateTree(ByVal info As TableRangeInfo) As velvatixTreeList
        If info Is Nothing Then
            Return Nothing
        End If
        Dim r As New velvatixTreeList()

        With r
            .Name = String.Format("tre{0}", Nz(info._nameRange, info.Name()))
            .MyGridInfo = info
            .TreeList1.OptionsView.ShowFilterPanelMode = DevExpress.XtraTreeList.ShowFilterPanelMode.Never
            .TreeList1.OptionsView.ShowIndicator = False
            'clear sort
            For Each c As DevExpress.XtraTreeList.Columns.TreeListColumn In .TreeList1.Columns
                c.SortOrder = SortOrder.None
            Next
            .TreeList1.Translate
        End With
        Return r
    End Function

    ''' <summary>
    ''' A tree has no single scalar value: reading always gives an empty string and assignments are
    ''' discarded; data is reached through MyGridInfo and the ITabularControl members.
    ''' </summary>
    Public Overrides Property Value() As String
        Get
            Return String.Empty
        End Get
        Set(ByVal value As String)

        End Set
    End Property

    Public Overrides Function TextVisible() As Boolean
        Return False
    End Function

    ''' <summary>
    ''' Returns the tree itself; AddCustomEditors registers repository items through it.
    ''' </summary>
    Private Function wrControl() As TreeList
        Return TreeList1
    End Function

    ''' <summary>
    ''' The data source is bound before AddCustomEditors, which looks up tree columns by field name,
    ''' and ExpandAll runs after binding so every loaded node starts expanded.
    ''' </summary>
    Private Sub Editor_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        TreeList1.DataSource = MyGridInfo._data
        AddCustomEditors()
        TreeList1.ExpandAll()
        ' The handler added here is removed in velvatixTreeList_Disposed. Keep the two in step if
        ' either changes.
        AddHandler TreeList1.CustomDrawNodeCell, AddressOf GridView_CustomDrawCell_ShowErrorInCell
    End Sub

    ''' <summary>
    ''' For each range column that has a name and a sample cell, asks the editor factory for a
    ''' repository item, registers it with the tree and assigns it to the column of the same field
    ''' name; Money cells also get a currency format. A failure on one column is logged, shown
    ''' through the parent UCBase only in debug or design mode, and the loop moves on to the next
    ''' column.
    ''' </summary>
    Private Sub AddCustomEditors()
        TextLogger.Debug("Adding custome editors for grid: {0}", MyGridInfo._nameRange)
        For Each c As BO.Forms.ColumnInfo In MyGridInfo.Columns
            TextLogger.Debug("Adding custome editors for column: {0}", c.ColumnName)
            Try
                ' The empty Then branch skips columns with no name or no sample cell.
                If String.IsNullOrEmpty(c.ColumnName) OrElse c.SampleCellInfo Is Nothing Then
                Else
                    Dim editor As DevExpress.XtraEditors.Repository.RepositoryItem = velvatixEditorFactory.GetRepositoryItem(c.SampleCellInfo)
                    If editor IsNot Nothing Then
                        ' The item is registered even when no tree column matches the name; only
                        ' the assignment below depends on the column.
                        wrControl.RepositoryItems.Add(editor)
                        Dim colEditor As TreeListColumn = TreeList1.Columns(c.ColumnName)
                        If colEditor IsNot Nothing Then
                            colEditor.ColumnEdit = editor
                        End If
                    End If
                    If c.SampleCellInfo._cellDataType = BO.Forms.CellDataType.Money Then
                        Dim col As TreeListColumn = TreeList1.Columns(c.ColumnName)
                        If col IsNot Nothing Then
                            ' "C" is the .NET standard currency format, rendered with the current
                            ' culture.
                            col.Format.FormatString = "C"
                            col.Format.FormatType = DevExpress.Utils.FormatType.Numeric
                        End If
                    End If
                End If

            Catch ex As Exception
                TextLogger.Log(ex)
                If velvatixContext.DebugMode OrElse velvatixContext.DesignMode Then
                    Dim parentCtl As UCBase = Me.GetParent(Of UCBase)
                    If parentCtl IsNot Nothing Then
                        parentCtl.Alert(ex.CreateVelvatixCmdArg())
                    End If
                End If
            End Try
        Next
        ' Flushes the debug lines written for every column in one go after the loop.
        TextLogger.Flush()
    End Sub

    Private Sub velvatixTreeList_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        RemoveHandler TreeList1.CustomDrawNodeCell, AddressOf GridView_CustomDrawCell_ShowErrorInCell
    End Sub

    ''' <summary>
    ''' Draws the validation state of each cell: the node Id serves as the row handle, a non-empty
    ''' message decorates the cell's view info, and CalcViewInfo recalculates the layout so the
    ''' error icon appears in this paint. Errors are only logged so painting never stops.
    ''' </summary>
    Private Sub GridView_CustomDrawCell_ShowErrorInCell(ByVal sender As Object, ByVal e As DevExpress.XtraTreeList.CustomDrawNodeCellEventArgs)
        Try
            Dim err As String = GetError(e.Node.Id, e.Column)
            SetError(e.EditViewInfo, err)
            e.EditViewInfo.CalcViewInfo(e.Graphics)
        Catch ex As Exception
            TextLogger.Log(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Validates only when the column Tag is a ColumnInfo, set in SettingsAfterRestoring, whose
    ''' sample cell carries validation info, and a parent UserForm exists; action columns carry a
    ''' ColumnURLCommand, so TryCast yields Nothing and they are never validated. Every other case
    ''' returns an empty string.
    ''' </summary>
    Private Function GetError(ByVal rowHandle As Integer, ByVal col As DevExpress.XtraTreeList.Columns.TreeListColumn) As String
        If col.Tag IsNot Nothing Then
            Dim ColInfo As ColumnInfo = TryCast(col.Tag, ColumnInfo)
            If ColInfo IsNot Nothing Then
                Dim cell As CellInfo = ColInfo.SampleCellInfo
                If cell IsNot Nothing AndAlso cell._validationInfo IsNot Nothing Then
                    Dim form As UserForm = Me.GetParent(Of UserForm)
                    If form IsNot Nothing Then
                        Return form.ValidateCellValue(MyGridInfo, ColInfo, rowHandle)
                    End If
                End If
            End If
        End If
        Return String.Empty
    End Function


    Private Sub SetError(ByVal cellInfo As DevExpress.XtraEditors.ViewInfo.BaseEditViewInfo, ByVal errorIconText As String)
        ' An empty message means the cell is valid and its view info is left untouched.
        If errorIconText = String.Empty Then
            Return
        End If

        cellInfo.ErrorIconText = errorIconText
        cellInfo.ShowErrorIcon = True
        cellInfo.FillBackground = True
        cellInfo.ErrorIcon = DevExpress.XtraEditors.DXErrorProvider.DXErrorProvider. _
            GetErrorIconInternal(DevExpress.XtraEditors.DXErrorProvider.ErrorType.Critical)
    End Sub


    ''' <summary>
    ''' The base OnEnter runs first, then the parent form is told this editor now has focus.
    ''' </summary>
    Protected Overrides Sub OnEnter(ByVal e As System.EventArgs)
        MyBase.OnEnter(e)
        Dim form As UserForm = Me.GetParent(Of UserForm)
        If form IsNot Nothing Then
            form.EnterEditor(Me)
        End If
    End Sub

    ''' <summary>
    ''' Reads and writes the tree's own edit switch; SettingsAfterRestoring sets it again from the
    ''' form's editable areas.
    ''' </summary>
    Public Overrides Property Editable() As Boolean
        Get
            Return TreeList1.OptionsBehavior.Editable
        End Get
        Set(ByVal value As Boolean)
            TreeList1.OptionsBehavior.Editable = value
        End Set
    End Property

    ''' <summary>
    ''' Runs while a value is being typed. Only a value that DNz turns into an empty string asks the
    ''' form to reset the cell, with the field name and node Id; non-empty values wait for
    ''' CellValueChanged. Errors are logged and the edit continues.
    ''' </summary>
    Private Sub TreeList1_CellValueChanging(ByVal sender As Object, e As CellValueChangedEventArgs) Handles TreeList1.CellValueChanging
        Try
            Dim v As Object = e.Value
            If DNz(v, String.Empty) = String.Empty Then
                Dim form As UserForm = Me.GetParent(Of UserForm)
                If form IsNot Nothing Then
                    form.ResetCellValue(MyGridInfo, Me, New CellChangedArgs() With {.FieldName = e.Column.FieldName,
                                                                                    .RowHandle = e.Node.Id,
                                                                                    .Value = e.Value})
                End If
            End If

        Catch ex As Exception
            TextLogger.Log(ex)
        End Try
    End Sub

    ''' <summary>
    ''' For editor value exceptions the default handling is switched off so the tree shows no
    ''' message of its own; any other exception type keeps the default handling.
    ''' </summary>
    Private Sub TreeList1_InvalidValueException(ByVal sender As Object, e As DevExpress.XtraEditors.Controls.InvalidValueExceptionEventArgs) Handles TreeList1.InvalidValueException
        If TypeOf e.Exception Is DevExpress.XtraEditors.Controls.EditorValueException Then
            e.ExceptionMode = DevExpress.XtraEditors.Controls.ExceptionMode.NoAction
        End If
    End Sub

    ''' <summary>
    ''' Each committed cell change goes to the form with the field name, the node Id as RowHandle
    ''' and the new value.
    ''' </summary>
    Private Sub TreeList1_CellValueChanged(ByVal sender As Object, e As CellValueChangedEventArgs) Handles TreeList1.CellValueChanged
        Dim form As UserForm = Me.GetParent(Of UserForm)
        If form IsNot Nothing Then
            form.SubmitCellValue(MyGridInfo, Me, New CellChangedArgs() With {.FieldName = e.Column.FieldName,
                                                                            .RowHandle = e.Node.Id,
                                                                            .Value = e.Value})
        End If
    End Sub

    Private Sub wrControl_RowUpdated(ByVal sender As Object, ByVal e As DevExpress.XtraTreeList.ValidateNodeEventArgs) Handles TreeList1.ValidateNode
        SubmitNodeValues(e.Node.Id, MyGridInfo)
    End Sub

    Private Sub SubmitNodeValues(ByVal row As Integer, ByVal info As TableRangeInfo)
    End Sub

    ''' <summary>
    ''' Delete acts only while the tree is editable; the form receives the range and this control
    ''' and carries out the row removal.
    ''' </summary>
    Private Sub TreeList1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TreeList1.KeyDown
        If e.KeyCode = Keys.Delete Then
            If TreeList1.OptionsBehavior.Editable Then
                Dim frm As UserForm = MyUserForm()
                If (frm IsNot Nothing) Then frm.DeleteRow(MyGridInfo, Me)
            End If
        End If
    End Sub

    Private Sub TreeList1_PopupMenuShowing(ByVal sender As Object, ByVal e As DevExpress.XtraTreeList.PopupMenuShowingEventArgs) Handles TreeList1.PopupMenuShowing
        TreeList_PopupMenuShowing(sender, e)
    End Sub

    ''' <summary>
    ''' A sum column on a parent node shows a computed total from GetNodeDisplayValue, so its editor
    ''' is cancelled there; leaf nodes in the same column stay editable, as do parent nodes in other
    ''' columns.
    ''' </summary>
    Private Sub TreeList1_ShowingEditor(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TreeList1.ShowingEditor
        If _sumColumns.Count > 0 Then
            If TreeList1.FocusedColumn IsNot Nothing AndAlso _sumColumns.Contains(TreeList1.FocusedColumn.FieldName) Then
                If TreeList1.FocusedNode.HasChildren Then
                    e.Cancel = True
                End If
            End If
        End If
    End Sub
#Region "settings"

    ''' <summary>
    ''' Adds the setting, or replaces the one already stored for that column, so the last call per
    ''' column wins; SaveSettings writes it and RestoreSettings applies it.
    ''' </summary>
    Friend Sub SavePopupSettings(ByVal colName As String, ByVal w As Integer, ByVal h As Integer, ByVal layout As String)
        If Not columnPopups.ContainsKey(colName) Then
            columnPopups.Add(colName, New PopupSetting With {.Width = w, .Height = h, .Layout = layout})

        Else
            columnPopups(colName) = New PopupSetting With {.Width = w, .Height = h, .Layout = layout}
        End If
    End Sub

    ''' <summary>
    ''' Writes every restorable part under one velvatixControl element. Layout and custom editors
    ''' are compressed and tree state is stored as returned; each command element appears only when
    ''' its property is not Nothing; sum columns, level appearances, action columns and popups
    ''' follow, using the element names RestoreSettings reads.
    ''' </summary>
    Public Overrides Function SaveSettings() As System.Xml.Linq.XElement
        Dim Result As XElement = <velvatixControl id=<%= GetValueID() %> type=<%= (Me.GetType) %>
                                     name=<%= Me.MyGridInfo.Name() %>
                                     mappedto=<%= Me.MyGridInfo._nameRange %>></velvatixControl>

        Result.SetElementValue("TreeView", Compressor.Compress(Me.TreeList1.SaveLayoutToString()))
        Result.SetElementValue("CustomEditors", Compressor.Compress(Me.TreeList1.SaveCustomEditorsToString()))

        Dim treeState As String = TreeListViewState.SaveTreeStateToString(TreeList1)
        Result.SetElementValue("_treeState", treeState)

        If Me.SelectCommand IsNot Nothing Then
            Result.Add(<SelectCommand CommandText=<%= SelectCommand.CommandText %>
                           Confirmation=<%= SelectCommand.Confirmation %>
                           RunImmediately=<%= (SelectCommand.RunImmediately) %>/>)
        End If

        If Me.DeleteCommand IsNot Nothing Then
            Result.Add(<DeleteCommand CommandText=<%= DeleteCommand.CommandText %>
                           Confirmation=<%= DeleteCommand.Confirmation %>
                           RunImmediately=<%= (DeleteCommand.RunImmediately) %>/>)
        End If

        If Me.InsertUpdateCommand IsNot Nothing Then
            Result.Add(<InsertUpdateCommand CommandText=<%= InsertUpdateCommand.CommandText %>
                           Confirmation=<%= InsertUpdateCommand.Confirmation %>
                           RunImmediately=<%= (InsertUpdateCommand.RunImmediately) %>/>)
        End If

        ' Joined into one string that RestoreSettings splits on commas, so field names in this
        ' list must not contain a comma.
        Result.SetElementValue("_sumColumns", _sumColumns.ConvertToParameter("", ",", ""))

        ' One itm child per appearance in list order, which is the node level order NodeCellStyle
        ' relies on.
        Dim appearances As XElement = <LevelAppearances><%= From itm As DevExpress.Utils.AppearanceObject In LevelAppearances
                                                            Select <itm><%= itm.SaveAppearanceToString(GetValueID()) %></itm> %></LevelAppearances>
        Result.Add(appearances)

        Dim actionList As XElement = <ActionColumns><%= From itm As ColumnURLCommand In ActionColumns
                                                        Select itm.SaveToXML %></ActionColumns>


        Result.Add(actionList)

        For Each kv As KeyValuePair(Of String, PopupSetting) In columnPopups
            Result.Add(<popup column=<%= kv.Key %> Width=<%= kv.Value.Width %> Height=<%= kv.Value.Height %> Layout=<%= kv.Value.Layout %>/>)
        Next


        Return Result
    End Function

    ''' <summary>
    ''' Commands are always rebuilt, taking empty text and RunImmediately False from absent
    ''' elements. Layout and custom editors are restored before popup settings are applied to column
    ''' editors. Sum columns change only when saved text exists, while action columns and
    ''' appearances are cleared and rebuilt; tree state is restored last.
    ''' </summary>
    Public Overrides Sub RestoreSettings(ByVal settingXML As System.Xml.Linq.XElement)
        SelectCommand = New URLCommand() With {.CommandText = Nz(settingXML...<SelectCommand>.@CommandText, String.Empty),
                                                 .Confirmation = Nz(settingXML...<SelectCommand>.@Confirmation, String.Empty),
                                                 .RunImmediately = Nz(settingXML...<SelectCommand>.@RunImmediately, False)}

        DeleteCommand = New URLCommand() With {.CommandText = Nz(settingXML...<DeleteCommand>.@CommandText, String.Empty),
                                                 .Confirmation = Nz(settingXML...<DeleteCommand>.@Confirmation, String.Empty),
                                                 .RunImmediately = Nz(settingXML...<DeleteCommand>.@RunImmediately, False)}

        InsertUpdateCommand = New URLCommand() With {.CommandText = Nz(settingXML...<InsertUpdateCommand>.@CommandText, String.Empty),
                                                     .Confirmation = Nz(settingXML...<InsertUpdateCommand>.@Confirmation, String.Empty),
                                                     .RunImmediately = Nz(settingXML...<InsertUpdateCommand>.@RunImmediately, False)}

        'Load the layout
        Dim treeViewSettingsXML As String = Nz(settingXML...<TreeView>.Value, String.Empty)
        ' An empty value means no layout was saved, and the current layout is kept.
        If Not String.IsNullOrEmpty(treeViewSettingsXML) Then
            Me.TreeList1.LoadFromString(Compressor.Decompress(treeViewSettingsXML))
        End If

        Dim customEditors As String = Nz(settingXML...<CustomEditors>.Value, String.Empty)
        If Not String.IsNullOrEmpty(customEditors) Then
            Me.TreeList1.RestoreCustomEditorsFromString(Compressor.Decompress(customEditors))
        End If


        For Each itm As XElement In settingXML.Descendants("popup")
            Dim colName As String = Nz(itm.@column, String.Empty)
            ' A missing Height or Width attribute becomes 0.
            Dim h As Integer = Nz(itm.@Height, 0).ToInteger
            Dim w As Integer = Nz(itm.@Width, 0).ToInteger
            Dim popupLayout As String = Nz(itm.@Layout, String.Empty)
            ' Only the first popup element per column counts, and settings already held, such as
            ' those from SavePopupSettings, are kept over the XML.
            If Not columnPopups.ContainsKey(colName) Then columnPopups.Add(colName, New PopupSetting With {.Width = w, .Height = h, .Layout = popupLayout})
        Next

        ' Popup settings reach only columns whose editor implements IGridPopupControl and whose
        ' field name has an entry.
        For Each col As DevExpress.XtraTreeList.Columns.TreeListColumn In Me.TreeList1.Columns
            If col.ColumnEdit IsNot Nothing Then
                Dim p As IGridPopupControl = TryCast(col.ColumnEdit, IGridPopupControl)
                If p IsNot Nothing Then
                    If columnPopups.ContainsKey(col.FieldName) Then
                        p.Width = columnPopups.Item(col.FieldName).Width
                        p.Height = columnPopups.Item(col.FieldName).Height
                        p.Layout = columnPopups.Item(col.FieldName).Layout
                    End If
                End If
            End If
        Next

        Dim templist As String = Nz(settingXML...<_sumColumns>.Value, String.Empty)
        If Not String.IsNullOrEmpty(templist) Then
            ' "Qty,Amount" becomes the list Qty, Amount; with no saved text the current list
            ' stays.
            Me._sumColumns = templist.Split(",").ToList
        End If


        ' Cleared first so repeated restores do not pile up entries; the matching tree columns are
        ' created later in SettingsAfterRestoring.
        ActionColumns.Clear()
        Dim actionList As IEnumerable(Of XElement) = settingXML.Descendants("ActionColumns")
        ' Only ColumnCmd elements inside ActionColumns elements are read.
        For Each actionXML As XElement In actionList.Descendants("ColumnCmd")
            If actionXML Is Nothing Then Continue For
            Dim ActionCmd As ColumnURLCommand = ColumnURLCommand.RestoreFromXML(actionXML)
            ActionColumns.Add(ActionCmd)
        Next
        LevelAppearances.Clear()
        Dim appearanceList As IEnumerable(Of XElement) = settingXML.Descendants("LevelAppearances")
        For Each itm As XElement In appearanceList.Descendants("itm")
            Dim s As String = Nz(itm.Value, String.Empty)
            ' Blank items are skipped instead of adding an empty appearance.
            If String.IsNullOrWhiteSpace(s) Then
                Continue For
            End If
            Dim app As DevExpress.Utils.AppearanceObject = s.RestoreAppearance()
            LevelAppearances.Add(app)
        Next

        Dim treeState As String = Nz(settingXML...<_treeState>.Value, String.Empty)
        TreeListViewState.LoadTreeStateFromString(TreeList1, treeState)

    End Sub

    ''' <summary>
    ''' The tree is editable when the parent form lists no editable areas or lists this range name;
    ''' for areas {"Orders"} and range "Lines" it becomes read-only, and with no parent form the
    ''' current setting stays. Columns matching a ColumnInfo then get its edit flag and the info as
    ''' Tag, and each action column is created.
    ''' </summary>
    Public Overrides Sub SettingsAfterRestoring()
        TreeList1.OptionsView.ShowHorzLines = True

        Dim form As UserForm = Me.GetParent(Of UserForm)
        If form IsNot Nothing Then
            If form._editableAreas Is Nothing OrElse form._editableAreas.Count = 0 OrElse form._editableAreas.Contains(MyGridInfo._nameRange) Then
                TreeList1.OptionsBehavior.Editable = True
            Else
                TreeList1.OptionsBehavior.Editable = False
            End If
        End If

        Dim cols As Dictionary(Of String, BO.Forms.ColumnInfo) = Me.MyGridInfo.GetColumnInfoDic()
        For Each col As DevExpress.XtraTreeList.Columns.TreeListColumn In Me.TreeList1.Columns()
            If cols.ContainsKey(col.FieldName) Then
                col.OptionsColumn.AllowEdit = cols(col.FieldName).Editable
                ' This Tag is what GetError reads to decide whether a cell is validated.
                col.Tag = cols(col.FieldName)
            End If
        Next

        ' Creating is skipped for columns that already exist by name, so running this again adds
        ' no duplicates.
        For Each act As ColumnURLCommand In ActionColumns
            CreateActionColumn(act)
        Next
    End Sub

#End Region

    Public Function ContainsSumColumn(col As String) As Boolean
        Return _sumColumns.Contains(col)
    End Function

    ''' <summary>
    ''' Empty names and duplicates are ignored; the tree is refreshed so parent nodes show the new
    ''' total.
    ''' </summary>
    Public Sub AddSumColumn(ByVal aColumnName As String)
        If Not String.IsNullOrEmpty(aColumnName) AndAlso Not _sumColumns.Contains(aColumnName) Then
            Me._sumColumns.Add(aColumnName)
            CalculateColumn(aColumnName)
        End If
    End Sub

    ''' <summary>
    ''' Removing a name that is not listed does nothing, and no refresh is done.
    ''' </summary>
    Public Sub RemoveSumColumn(ByVal aColumnName As String)
        If _sumColumns.Contains(aColumnName) Then
            _sumColumns.Remove(aColumnName)
            CalculateColumn(aColumnName)
        End If
    End Sub

    ''' <summary>
    ''' Only a refresh is needed: totals are not stored but recomputed in GetNodeDisplayValue on
    ''' every display.
    ''' </summary>
    Private Sub CalculateColumn(ByVal aColumnName As String)
        TreeList1.Refresh()
    End Sub

    ''' <summary>
    ''' A leaf returns its own value converted to Decimal; an inner node returns the sum of its
    ''' children's results, so its own value is ignored. Example: a parent with a leaf of 2 and a
    ''' child node holding leaves 3 and 5 gives 2 + 8 = 10.
    ''' </summary>
    Private Function GetNodeSummary(ByVal node As TreeListNode, ByVal column As TreeListColumn) As Decimal
        If (node.Nodes.Count = 0) Then
            Return node.Item(column).ToString.ToDecimal
        End If

        Dim sum As Decimal
        For Each childNode As TreeListNode In node.Nodes
            sum += GetNodeSummary(childNode, column)
        Next
        Return sum
    End Function

    ''' <summary>
    ''' Leaves keep their own values; only parent nodes in sum columns show the computed total.
    ''' </summary>
    Private Sub TreeList1_GetNodeDisplayValue(ByVal sender As Object, ByVal e As DevExpress.XtraTreeList.GetNodeDisplayValueEventArgs) Handles TreeList1.GetNodeDisplayValue
        If e.Node.Nodes.Count = 0 Then
            Exit Sub
        End If

        If _sumColumns.Contains(e.Column.FieldName) Then
            e.Value = GetNodeSummary(e.Node, e.Column)
        End If
    End Sub


    ''' <summary>
    ''' Appearance per node level, index 0 for root nodes; levels at or beyond the list's count keep
    ''' the default look.
    ''' </summary>
    Public Property LevelAppearances As New List(Of DevExpress.Utils.AppearanceObject)
    Private Sub TreeList1_NodeCellStyle(ByVal sender As Object, ByVal e As DevExpress.XtraTreeList.GetCustomNodeCellStyleEventArgs) Handles TreeList1.NodeCellStyle
        Dim Level As Integer = e.Node.Level
        If Level < LevelAppearances.Count Then
            e.Appearance.AssignInternal(LevelAppearances(Level))

        End If

    End Sub

#Region "Tabular Control"
    ''' <summary>
    ''' Counts every node in the tree, including children under collapsed parents.
    ''' </summary>
    Public Function RowCount() As Integer Implements ITabularControl.RowCount
        Return TreeList1.AllNodesCount
    End Function

    ''' <summary>
    ''' Rereads one row from the workbook into the bound DataRow: the node Id maps to the Excel row
    ''' through MyGridInfo, and each named column is read from its ExcelColIdx and parsed with the
    ''' table's parser at the same position i. Nodes without a DataRowView record are left
    ''' unchanged.
    ''' </summary>
    Public Sub ReloadRowFromXls(pXls As FlexCel.XlsAdapter.XlsFile, RowId As Integer) Implements ITabularControl.ReloadRowFromXls
        Dim Sheet As Integer = MyGridInfo.SheetIdx
        Dim RowIdxInXls As Integer = MyGridInfo.GetExcelRowIndex(RowId)
        Dim Node As TreeListNode = TreeList1.FindNodeByID(RowId)
        Dim rowview As Object = TreeList1.GetDataRecordByNode(Node)
        If rowview IsNot Nothing Then
            Dim theRowView As DataRowView = TryCast(rowview, DataRowView)
            If theRowView IsNot Nothing Then
                Dim Row As DataRow = theRowView.Row
                Dim tbl As DataTable = Row.Table
                Dim parser As Dictionary(Of Integer, BO.velvatixParse) = tbl.MyParser
                For i As Integer = 0 To MyGridInfo.Columns.Count - 1
                    Dim InfoFld As ColumnInfo = MyGridInfo.Columns(i)
                    If Not String.IsNullOrEmpty(InfoFld.ColumnName) Then
                        Dim lRaw As String = pXls.ReadCell(Sheet, InfoFld.ExcelColIdx, RowIdxInXls)
                        Row(InfoFld.ColumnName) = parser(i).Parse(lRaw)
                    End If
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' The handle is a node Id, the same value passed as RowHandle in cell change events.
    ''' </summary>
    Friend Sub DeleteRow(ByVal pRowHandle As Integer)
        Dim curNode As TreeListNode = TreeList1.FindNodeByID(pRowHandle)
        TreeList1.DeleteNode(curNode)
    End Sub

    Private Sub ITabularControl_DeleteRow(pRowHandle As Integer) Implements ITabularControl.DeleteRow
        DeleteRow(pRowHandle)
    End Sub

    ''' <summary>
    ''' Checked nodes take precedence, then the focused node, then an empty list. With nodes 3 and 7
    ''' checked and node 5 focused the result is 3, 7.
    ''' </summary>
    Friend Function GetSelectedIndices() As List(Of Integer)
        Dim SelectedList As List(Of TreeListNode) = TreeList1.GetAllCheckedNodes()
        If SelectedList.Count > 0 Then
            Return SelectedList.Select(Function(node) node.Id).ToList()
        End If

        If TreeList1.FocusedNode IsNot Nothing Then
            Dim Rv As New List(Of Integer)
            Rv.Add(TreeList1.FocusedNode.Id)
            Return Rv
        End If
        Return New List(Of Integer)
    End Function

    Private Function ITabularControl_GetSelectedIndices() As System.Collections.Generic.List(Of Integer) Implements ITabularControl.GetSelectedIndices
        Return GetSelectedIndices()
    End Function

    Private _hasError As Boolean = True
    Public ReadOnly Property IsValid() As Boolean Implements ITabularControl.IsValid
        Get
            Return _hasError
        End Get
    End Property

    ''' <summary>
    ''' Finds the node by Id and turns its data record into a field-name to value dictionary for the
    ''' form.
    ''' </summary>
    Public Function GetRowDictionaryAtIndex(ByVal pRowHandle As Integer) As System.Collections.Generic.Dictionary(Of String, String) Implements ITabularControl.GetRowDictionaryAtIndex
        Dim curNode As TreeListNode = TreeList1.FindNodeByID(pRowHandle)
        Dim rowview As Object = TreeList1.GetDataRecordByNode(curNode)
        Return BOFactory.Obj2Dictionary(rowview)
    End Function
#End Region

#Region "Commands"
    ' As after a restore, an unused command is one with empty text (the form reads them without a check).
    Public Property DeleteCommand() As New BO.Forms.URLCommand Implements ITabularControl.DeleteCommand
    Public Property SelectCommand() As New BO.Forms.URLCommand Implements ITabularControl.SelectCommand
    Public Property InsertUpdateCommand() As New BO.Forms.URLCommand Implements ITabularControl.InsertUpdateCommand

    ''' <summary>
    ''' SelectCommand runs for the newly focused node first. InsertUpdateCommand then runs for the
    ''' node that was left, whether or not there is a SelectCommand.
    ''' </summary>
    Private Sub GridView1_SelectionChanged(ByVal sender As Object, ByVal e As DevExpress.XtraTreeList.FocusedNodeChangedEventArgs) Handles TreeList1.FocusedNodeChanged
        ' With no newly focused node neither command runs.
        If e.Node Is Nothing Then Exit Sub
        ' SelectCommand runs only when its text is not blank, a parent form exists and the tree
        ' has nodes; its errors are shown to the user without stopping InsertUpdateCommand.
        If Not (SelectCommand Is Nothing OrElse String.IsNullOrWhiteSpace(SelectCommand.CommandText) OrElse MyUserForm() Is Nothing OrElse TreeList1.Nodes.Count = 0) Then
            Try
                Dim rowview As Object = TreeList1.GetDataRecordByNode(e.Node)
                ' A new node without a data record runs no SelectCommand.
                If rowview IsNot Nothing Then
                    Dim record As Dictionary(Of String, String) = BOFactory.Obj2Dictionary(rowview)
                    MyUserForm().PrepareAndRunCommand(SelectCommand.CommandText, record)
                End If

            Catch ex As Exception
                ControlExtensions.AlertError(Me, ex)
            End Try
        End If

        ' The first focus has no previous node, so there is nothing to save.
        If e.OldNode Is Nothing Then
            Exit Sub
        End If

        ' The same conditions as for SelectCommand apply, and a left node without a data record is
        ' skipped.
        If InsertUpdateCommand Is Nothing OrElse String.IsNullOrWhiteSpace(InsertUpdateCommand.CommandText) OrElse MyUserForm() Is Nothing OrElse TreeList1.Nodes.Count = 0 Then Exit Sub
        Try
            Dim rowview As Object = TreeList1.GetDataRecordByNode(e.OldNode)
            If rowview Is Nothing Then
                Exit Sub
            End If

            Dim record As Dictionary(Of String, String) = BOFactory.Obj2Dictionary(rowview)
            MyUserForm().PrepareAndRunCommand(InsertUpdateCommand.CommandText, record)

        Catch ex As Exception
            ControlExtensions.AlertError(Me, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Runs when an action link is clicked; the focused column and node identify the cell, and the
    ''' column Tag must be a ColumnURLCommand. Confirmation text is filled with the row's values and
    ''' anything but OK stops; the command then runs with the row record. Errors are logged and
    ''' shown.
    ''' </summary>
    Private Sub ActionClicked(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Dim CurrentColumn As TreeListColumn = TreeList1.FocusedColumn
            Dim CurrentNode As TreeListNode = TreeList1.FocusedNode
            If CurrentColumn Is Nothing OrElse CurrentColumn.Tag Is Nothing OrElse CurrentNode Is Nothing Then
                Exit Sub
            End If
            Dim Info As ColumnURLCommand = TryCast(CurrentColumn.Tag, ColumnURLCommand)
            If Info IsNot Nothing Then
                Dim parentFrm As UserForm = MyUserForm()
                If parentFrm Is Nothing Then
                    Exit Sub
                End If


                Dim rowview As Object = TreeList1.GetDataRecordByNode(CurrentNode)

                Dim record As Dictionary(Of String, String) = BOFactory.Obj2Dictionary(rowview)
                Dim cmd As String = Info.UrlCommand
                Dim confirmation As String = Info.Confirmation
                If Not String.IsNullOrWhiteSpace(confirmation) Then
                    If MsgBox.Confirm(confirmation.DecorateWithDictionary(record, False, "")) <> Windows.Forms.DialogResult.OK Then Exit Sub
                End If
                If Not String.IsNullOrEmpty(cmd) Then
                    parentFrm.PrepareAndRunCommand(cmd, record)
                End If

            End If
        Catch ex As Exception
            TextLogger.Log(ex)
            Me.AlertError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' The column name is "ActionColumn_" plus the Id, so Id 7 gives "ActionColumn_7"; an existing
    ''' column with that name is left unchanged, and an empty Id creates nothing. Width is applied
    ''' only when positive.
    ''' </summary>
    Private Function CreateActionColumn(info As ColumnURLCommand) As TreeListColumn
        If String.IsNullOrEmpty(info.Id) Then
            Return Nothing
        End If
        Dim lColName As String = "ActionColumn_" & info.Id
        Dim actionColumn As TreeListColumn = TreeList1.Columns.ColumnByName(lColName)
        If actionColumn Is Nothing Then
            actionColumn = TreeList1.Columns.Add
            actionColumn.Name = lColName
            actionColumn.Caption = info.Header
            actionColumn.Tag = info
            actionColumn.ToolTip = info.ToolTips
            Dim r As New DevExpress.XtraEditors.Repository.RepositoryItemHyperLinkEdit()
            r.Image = info.Image
            r.SingleClick = True
            r.ImageAlignment = DevExpress.Utils.HorzAlignment.Center
            actionColumn.ColumnEdit = r
            actionColumn.Visible = True
            If info.Width > 0 Then actionColumn.Width = info.Width
            ' The click handler is attached only to the newly created link editor, so each action
            ' column gets exactly one handler.
            AddHandler r.Click, AddressOf ActionClicked
        End If
        Return Nothing
    End Function

#End Region

End Class
End Namespace
