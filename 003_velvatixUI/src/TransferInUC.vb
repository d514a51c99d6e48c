' Loads rows from an Excel mapping range, the clipboard or a DataTable passed in the command
' arguments, previews them in a grid, and posts them through RefDataImporter. The constructor
' reads the arguments into fields and decides whether the id names a business object or user table
' data, and that choice steers every later step. On load the grid is bound, the saved layout is
' restored, key columns are tinted and any passed table is read at once. Import fills
' _importDataTable, then ReadDataTable turns it into _list, and Post hands _list or the table to
' the importer. Preview mode blocks both Import and Post.
Imports System
Imports System.Collections.Generic
Imports System.Data
Imports DevExpress.XtraBars.Docking2010.Views.WindowsUI
Imports velvatix.Helper
Imports velvatix.BO
Imports velvatix.UI.Extensions
Imports System.Linq
Imports DevExpress.XtraEditors.DXErrorProvider


Public Class TransferInUC : Inherits UCBase

    ''' <summary>
    ''' A Nothing argument set is replaced by an empty one, so the key lookups below need no null
    ''' checks.
    ''' </summary>
    Public Sub New(ByVal args As velvatixCmdArgs)
        InitializeComponent()

        _args = args
        If _args Is Nothing Then _args = New velvatixCmdArgs
        ' The field initializer runs before this body, so _mode stays "iu" when no "mode" key is
        ' given, and both insert and update are then allowed.
        _mode = _args.GetValueByKey("mode", _mode)
        _autoIndexColumn = _args.GetValueByKey("key", String.Empty)
        ' Preview mode is on when the "preview" value matches Y or 1; any other value, or no key
        ' at all, leaves Import and Post enabled.
        _isPreviewOnly = _args.GetValueByKey("preview", String.Empty).MatchesRegExp("Y|1", True)
        ' Start and seed default to -1, so FillAutoIndex would number rows -1, -2, -3 unless both
        ' are supplied.
        _start = _args.GetValueByKey("start", -1).ToInteger
        _seed = _args.GetValueByKey("seed", -1).ToInteger

        _IFileName = _args.GetValueByKey("file", String.Empty)

        If Not String.IsNullOrEmpty(_args.Id) Then
            _dataName = _args.Id
            ' Ids with the velvatix.BO prefix take the security key "<id>.TransferIn". Any other
            ' id is treated as user table data, even when no PBFInfo matches and no security key
            ' is set.
            If _dataName.StartsWith("velvatix.BO", StringComparison.OrdinalIgnoreCase) Then
                Me.SecurityKey = String.Format("{0}.TransferIn", _dataName)
            Else
                Dim dummy As PBFInfo = Nothing
                If velvatix.BO.PBFInfoList.ContainsCode(_dataName, dummy) Then
                    Me.SecurityKey = String.Format("{0}", velvatix.BO.PBFInfoList.GetPBFInfo(_dataName).PermissionId)
                End If
                _isUserTableData = True
            End If

        End If

        ' Only a DataTable passed as BO is kept; other BO types are ignored.
        If Not _args.BO Is Nothing AndAlso TypeOf (_args.BO) Is DataTable Then
            _importDataTable = _args.BO
        End If

    End Sub

    Private Sub UC_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        If Me.DesignMode Then Return
        Try
            If _isUserTableData Then
                GridControl1.DataSource = _importDataTable
            Else
                ' Binding a list that holds one sample object and then clearing it gives the grid
                ' that object's columns with no rows. When no sample object is returned, _list
                ' stays Nothing and the grid is bound to Nothing.
                Dim bo As Object = BOFactory.CreateSampleObj(_dataName)
                If Not bo Is Nothing Then
                    _list = New List(Of Object)
                    _list.Add(bo)
                End If
                GridControl1.DataSource = _list
                If Not _list Is Nothing Then _list.Clear()
                GridControl1.RefreshDataSource()
            End If
            ' RestoreLayout has no handler of its own, so a failure there is logged by this Catch.
            Me.RestoreLayout()
        Catch ex As Exception
            velvatix.Helper.TextLogger.Log(ex)
        End Try

        ' This runs outside the Try, so key columns are tinted light yellow even when binding or
        ' layout restore failed.
        Dim keys As List(Of String) = BOFactory.GetKeys(_dataName)
        If keys.Count > 0 Then
            For Each gc As DevExpress.XtraGrid.Columns.GridColumn In GridView1.Columns
                If keys.Contains(gc.FieldName) Then gc.AppearanceCell.BackColor = Color.LightYellow
            Next
        End If

        ' A table handed in through the arguments is read right away, and the alert appears only
        ' when at least one record results.
        If Not _importDataTable Is Nothing Then
            Try
                Me.Cursor = Cursors.WaitCursor
                ReadDataTable()
                If Not _list Is Nothing AndAlso _list.Count > 0 Then
                    Alert(velvatixCmdArgs.NewDataTransferAlert(_list, ResStr("Read {0} data records"), _list.Count))
                End If
            Catch ex As Exception
                SendMsg(ex)
            End Try
        End If

        ' The cursor is reset here whichever branch ran.
        Me.Cursor = Cursors.Arrow
    End Sub

    ''' <summary>
    ''' For example, _dataName "velvatix.BO.Item" gives "TRANSFERIN_VELVATIX.BO.ITEM", and that id
    ''' feeds the layout keys below.
    ''' </summary>
    Public Overrides Function GetIdValue() As Object
        Return String.Format("TransferIn_{0}", _dataName).ToUpper
    End Function

    Public Overrides ReadOnly Property PartTitle() As String
        Get
            ' User table titles come from TBDInfoList descriptions, and business object titles
            ' from the resource string for the leaf of the name.
            If _isUserTableData Then
                Return String.Format("{0}:{1}", ResStr("TransferIn"), velvatix.BO.TBDInfoList.GetDescription(_dataName))
            Else
                Return String.Format("{0}:{1}", ResStr("TransferIn"), ResStr(Leaf(Nz(_dataName, String.Empty))))
            End If
        End Get
    End Property

    Public Overrides Function isPermited() As Boolean
        Return True
    End Function

    Protected Overrides ReadOnly Property GetLayoutCode() As String
        Get
            Return String.Format("Layout_{0}", GetIdValue.ToString)
        End Get
    End Property

    Protected Overridable Function Get_DefaultLayout() As GridExCol()
        Return Nothing
    End Function

    ''' <summary>
    ''' The grid layout is stored under the layout code, and the custom editors are stored
    ''' compressed under "CustomEditors_" plus the same code. RestoreLayout reads both back with the
    ''' same keys, so the two must stay in step.
    ''' </summary>
    Public Overrides Sub SaveLayout()
        Try
            GridView1.SaveLayout(Me.GetLayoutCode)

            Dim m As String = GridView1.SaveCustomEditorsToString()
            Dim fr As New velvatix.Helper.FileRepository()
            fr.SaveToRepository("CustomEditors_" + Me.GetLayoutCode, Compressor.Compress(m), False)
        Catch ex As Exception
            velvatix.Helper.TextLogger.Log(ex)
        End Try

    End Sub

    Protected Overrides Sub RestoreLayout()
        GridView1.RestoreLayout(Me.GetLayoutCode)


        'Restore  Custom Editors
        Dim fr As New velvatix.Helper.FileRepository
        Dim content As String = fr.LoadFromRepository("CustomEditors_" + Me.GetLayoutCode, False)
        ' Custom editors are restored only when something was saved before.
        If Not String.IsNullOrEmpty(content) Then
            GridView1.RestoreCustomEditorsFromString(Compressor.Decompress(content))
        End If
    End Sub

    Public Overrides Sub ResetLayout()
        ' The flag is cleared before the reset, so the reset layout is not written back by the
        ' save-on-close handling.
        _SaveLayoutOnClose = False
        GridView1.ResetLayout(Me.GetLayoutCode)
    End Sub

    Dim _actions As List(Of DevExpress.XtraBars.Docking2010.Views.WindowsUI.DocumentAction) = Nothing
    ''' <summary>
    ''' The action list is built once and cached. Both inserts go to index 0, so Post ends up first
    ''' and Import second, ahead of the base actions.
    ''' </summary>
    Public Overrides Function MyActions() As List(Of DevExpress.XtraBars.Docking2010.Views.WindowsUI.DocumentAction)
        If _actions Is Nothing Then
            _actions = MyBase.MyActions
            _actions.Insert(0, NewDocumentAction("Import", "", "", 32))
            _actions.Insert(0, NewDocumentAction("Post", "", "", 32))
        End If
        Return _actions
    End Function

    ''' <summary>
    ''' Import is disabled only in preview mode and otherwise falls through to the base rule. Post
    ''' also needs rows: table rows for user table data, list items otherwise.
    ''' </summary>
    Protected Overrides Function CanExcecute(ByVal cmd As String) As Boolean
        Select Case cmd
            Case "Import"
                If _isPreviewOnly Then Return False
            Case "Post"
                If _isPreviewOnly Then Return False
                If _isUserTableData Then
                    If _importDataTable Is Nothing OrElse _importDataTable.Rows.Count = 0 Then Return False
                Else
                    If _list Is Nothing OrElse _list.Count = 0 Then Return False
                End If
                Return True
            Case "View", "Print"
                Return True
        End Select
        Return MyBase.CanExcecute(cmd)
    End Function

    Protected Overrides Sub RouteCommand(ByVal cmd As String)
        Try
            Select Case cmd
                Case "Print"
                    GridView1.PrintDialog()
                    Return

                ' "TransferIn" and "Post" run the same posting path, and both are refused in
                ' preview mode.
                Case "TransferIn", "Post"
                    If _isPreviewOnly Then
                        SendMsg("Preview only")
                        Return
                    End If

                    If MsgBox.Confirm(ResStr("Import data from the list below ?")) = System.Windows.Forms.DialogResult.OK Then

                        If _isUserTableData Then
                            ' The user table path posts the whole DataTable, along with the
                            ' non-empty argument values, and then closes the control.
                            Dim cfgNum As Integer = RefDataImporter.Import(_dataName, _importDataTable, _args.GetNonEmptyDictionary)
                            RunFormFlaggingAfterPosting(Nothing)
                            SendMsg(ResStr("Result_Transfer_In"), cfgNum, _dataName)
                            Me.Close()
                        Else
                            Dim importer As New velvatix.BO.RefDataImporter(_dataName)
                            ' The business object path posts _list and then rebinds it. Whatever
                            ' remains in _list afterwards is shown again, and an empty list closes
                            ' the control.
                            Dim result As Integer = importer.TransferIn(_list)

                            RunFormFlaggingAfterPosting(Nothing)

                            SendMsg(ResStr("Result_Transfer_In"), result, _dataName)
                            GridControl1.DataSource = _list
                            If _list.Count > 0 Then
                                GridView1.RefreshData()
                            Else
                                Me.Close()
                            End If

                            ' The importer cache for this data name is invalidated after every
                            ' object post, even when the control has just closed.
                            velvatix.BO.RefDataImporter.InvalidateCache(_dataName)
                        End If

                    End If
                Case "Import"
                    If _isPreviewOnly Then
                        SendMsg("Preview only")
                        Return
                    End If
                    ' Import asks for a file or clipboard data and reads it into the grid.
                    ReadDataSource()

                Case Else
                    MyBase.RouteCommand(cmd)

            End Select
        Catch ex As Exception
            MsgBox.ShowError(ex)
            velvatix.Helper.TextLogger.Log(ex)
        End Try
    End Sub

    Dim _isPreviewOnly As Boolean = False
    Dim _dataName As String = String.Empty
    Dim _isUserTableData As Boolean = False
    Private _importDataTable As DataTable
    ''' <summary>
    ''' A file name from the dialog takes precedence over a clipboard table. The extra text
    ''' "Clipboard data" is added to the alert only for the clipboard path. When _list is still
    ''' Nothing after the dialog, no alert is raised and the grid is left as it was.
    ''' </summary>
    Private Sub ReadDataSource()
        Dim msg = String.Empty
        Using frm As New AskDataSource

            If frm.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                If Not String.IsNullOrEmpty(frm._fileName) Then
                    _IFileName = frm._fileName
                    Me.Cursor = Cursors.WaitCursor
                    ImportFile()

                ElseIf Not frm._dt Is Nothing Then
                    msg = ResStr("Clipboard data")
                    _importDataTable = frm._dt
                    ReadDataTable()
                End If
            End If

        End Using

        If Not _list Is Nothing Then
            If _list.Count = 0 Then
                Alert(velvatixCmdArgs.NewDataTransferAlert(_importDataTable, ResStr("No data read from datasource")))
            Else
                Alert(velvatixCmdArgs.NewDataTransferAlert(_importDataTable, ResStr("Result_Transfer_In"), _list.Count, msg))
            End If
            GridControl1.DataSource = _list
            Me.Cursor = Cursors.Arrow
        End If
    End Sub

    ''' <summary>
    ''' These public fields come from the constructor arguments: _mode selects insert ("i") and/or
    ''' update ("u"), _autoIndexColumn names the column to number, and _start and _seed give the
    ''' first number and the step.
    ''' </summary>
    Public _autoIndexColumn As String = String.Empty, _mode As String = "iu", _start As Integer = -1, _seed As Integer = -1
    Private Function ImportFile() As List(Of Object)
        ' Only .xls and .xlsx names are read, and any other file leaves the table and list
        ' unchanged. One map data group is read directly, several make the user pick one, and none
        ' leaves the previous table in place before ReadDataTable runs again.
        If _IFileName.MatchesRegExp("xls$|xlsx$", True) Then
            Dim xlsx As New ExcelReader(_IFileName)
            Dim mapDataGroup As List(Of velvatix.BO.SimpleInfo) = xlsx.GetMapDataGroup
            If mapDataGroup.Count = 1 Then
                _importDataTable = xlsx.ReadMappingRanges(mapDataGroup(0).Code)
            ElseIf mapDataGroup.Count > 1 Then
                Dim dgName As String = ValueSelector.SelectValue(mapDataGroup, ResStr("Select data group"), "", Nothing, "")
                _importDataTable = xlsx.ReadMappingRanges(dgName)
            End If

            ReadDataTable()
        End If
        Return _list
    End Function

    Private _list As List(Of Object)
    Private Sub ReadDataTable()
        Try
            ' User table data skips importer conversion and auto-numbering: its rows are listed as
            ' they are read.
            If _isUserTableData Then _list = New velvatix.BO.RefDataImporter(_dataName).ReadDataTable(_importDataTable) : Return
            Me.Cursor = Cursors.WaitCursor
            ' For business objects the key column is numbered first, and the importer is then told
            ' from _mode whether inserts and updates are allowed before it converts the rows.
            Dim importer As New velvatix.BO.RefDataImporter(_dataName)
            FillAutoIndex(_importDataTable)
            importer._insert = CanInsert()
            importer._update = CanUpdate()
            _list = importer.ReadDataTable(_importDataTable)
            GridControl1.DataSource = _list
        Catch ex As Exception
            SendMsg(ex)
        End Try
        Me.Cursor = Cursors.Arrow
    End Sub

    Public Function CanInsert() As Boolean
        Return _mode.MatchesRegExp("i", True)
    End Function

    Public Function CanUpdate() As Boolean
        Return _mode.MatchesRegExp("u", True)
    End Function

#Region " Fill Autoindex "
    ''' <summary>
    ''' Numbering happens only when the key column exists and inserts are allowed. In insert-only
    ''' mode every row is renumbered: with start 100 and seed 10, three rows get 100, 110 and 120.
    ''' In insert-update mode only rows with a missing key are numbered, so the values "", "7" and
    ''' "0" become 100, 7 and 110. This keeps existing keys for updates.
    ''' </summary>
    Private Sub FillAutoIndex(ByVal pTable As DataTable)
        If pTable Is Nothing Then Return
        If String.IsNullOrEmpty(_autoIndexColumn) Then Return
        Dim colDic As Dictionary(Of String, Integer) = pTable.MyColumns
        If Not colDic.ContainsKey(_autoIndexColumn) Then Return
        Dim lastIdx As Integer = _start
        If CanInsert() Then
            If Not CanUpdate() Then
                For Each row As DataRow In pTable.Rows
                    row(_autoIndexColumn) = lastIdx
                    lastIdx += _seed
                Next
            Else
                For Each row As DataRow In pTable.Rows
                    ' A key counts as missing when its text is blank or parses to the number zero.
                    ' Any other text, even text that is not numeric, is left alone.
                    Dim s As String = DNz(row(_autoIndexColumn).ToString, 0)
                    Dim v As Double
                    If String.IsNullOrWhiteSpace(s) OrElse (Double.TryParse(s.Trim, v) AndAlso v = 0) Then
                        row(_autoIndexColumn) = lastIdx
                        lastIdx += _seed
                    End If
                Next
            End If
        End If
    End Sub
#End Region

    ''' <summary>
    ''' The grid's context menu is built by the shared grid extension helper.
    ''' </summary>
    Private Sub GridView1_PopupMenuShowing(ByVal sender As Object, ByVal e As DevExpress.XtraGrid.Views.Grid.PopupMenuShowingEventArgs) Handles GridView1.PopupMenuShowing
        GridExtentions.GridView_PopupMenuShowing(sender, e)
    End Sub

End Class
