Imports System.Collections.Generic
Imports System.Linq
Imports DevExpress.Data
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraGrid.Views.Grid
Imports velvatix.BO
Imports velvatix.Helper
Imports velvatix.UI.Extensions
Imports TextLogger = velvatix.Helper.TextLogger
Imports DevExpress.XtraBars.Docking2010.Views.WindowsUI

Public Class TransImportUC
    Inherits UCBase

    Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        _args = New velvatixCmdArgs
    End Sub
    Private Sub TransImportUC_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If DesignMode Then Return
        Try
            GridControl1.DataSource = _list
            ' If restoring the saved layout or the subclass's predefined columns throws, the grid
            ' falls back to the selector-grid decoration with the find panel hidden; only a
            ' failure of that fallback is logged.
            GridView1.RestoreLayout(GetLayoutCode)
            DecorateWithPredefinedColumns()
        Catch ex As Exception
            Try
                GridView1.Decorate_As_SelectorGrid()
                GridView1.OptionsFind.AlwaysVisible = False
                GridView1.OptionsFind.AllowFindPanel = False
            Catch ex2 As Exception
                TextLogger.Log(ex2)
            End Try
        End Try
        GridView1.OptionsView.ColumnAutoWidth = False
        ' Guards against _args having been set to Nothing after the constructor, so the lookup
        ' below cannot fail on a null.
        If _args Is Nothing Then _args = New velvatixCmdArgs
        ' The "preview" value (empty when the key is absent) is matched against the pattern Y|1; a
        ' match switches to PreviewOnly, which disables Import and Post in CanExcecute and makes
        ' Escape close the part.
        If Me._args.GetValueByKey("preview", String.Empty).MatchesRegExp("Y|1", True) Then
            _workingMode = PostingMode.PreviewOnly
        End If
    End Sub

#Region " Declaration "

    ''' <summary>
    ''' The id is the upper-cased _dataName, so with the default "Import" it is "IMPORT" and
    ''' GetLayoutCode yields "Layout_IMPORT".
    ''' </summary>
    Public Overrides Function GetIdValue() As Object
        Return _dataName.ToUpper
    End Function

    Public Overrides ReadOnly Property PartTitle() As String
        Get
            ' With no custom title the caption is the "Import" resource alone; otherwise both
            ' resources are joined by a hyphen.
            If String.IsNullOrEmpty(_customTitle) Then
                Return ResStr("Import")
            Else
                Return ResStr("Import") & "-" & ResStr(_customTitle)
            End If
        End Get
    End Property

    Public Overrides Function isPermited() As Boolean

        Return True
    End Function

    Protected Overridable Sub DecorateWithPredefinedColumns()

    End Sub
    Protected Overrides ReadOnly Property GetLayoutCode() As String
        Get
            Return String.Format("Layout_{0}", GetIdValue.ToString)
        End Get
    End Property
    Protected Overridable Function Get_DefaultLayout() As GridExCol()
        Return Nothing
    End Function

    ''' <summary>
    ''' The grid layout is stored under the layout code. The custom editors are serialised,
    ''' compressed and stored separately under "CustomEditors_" plus that code. Any failure is only
    ''' logged.
    ''' </summary>
    Public Overrides Sub SaveLayout()
        Try
            GridView1.SaveLayout(GetLayoutCode)
            Dim customEditorsString As String = GridView1.SaveCustomEditorsToString
            Dim rep As New FileRepository
            rep.SaveToRepository("CustomEditors_" & Me.GetLayoutCode, Compressor.Compress(customEditorsString), False)
        Catch ex As Exception
            TextLogger.Log(ex)
        End Try
    End Sub


    ''' <summary>
    ''' Mirrors SaveLayout: the layout is restored first, and the editors are decompressed only when
    ''' the repository returned non-empty content.
    ''' </summary>
    Protected Overrides Sub RestoreLayout()
        GridView1.RestoreLayout(GetLayoutCode)
        Dim rep As New FileRepository
        Dim content As String = rep.LoadFromRepository("CustomEditors_" & Me.GetLayoutCode, False)
        If Not String.IsNullOrEmpty(content) Then
            GridView1.RestoreCustomEditorsFromString(Compressor.Decompress(content))
        End If
    End Sub
    Public Overrides Sub ResetLayout()
        ' Turns off _SaveLayoutOnClose before resetting the grid layout.
        _SaveLayoutOnClose = False
        GridView1.ResetLayout(GetLayoutCode)
    End Sub
    Private Sub GridView1_PopupMenuShowing(sender As Object, e As PopupMenuShowingEventArgs) Handles GridView1.PopupMenuShowing
        GridView_PopupMenuShowing(sender, e)
    End Sub
    ''' <summary>
    ''' The list is built once and cached. The inserts leave Post, Import, ShowMarked and ZView at
    ''' the front, ahead of the base actions.
    ''' </summary>
    Public Overrides Function MyActions() As List(Of DevExpress.XtraBars.Docking2010.Views.WindowsUI.DocumentAction)
        If _actions Is Nothing Then
            _actions = MyBase.MyActions
            _actions.Insert(0, NewDocumentAction("Import", "", "", 32))
            _actions.Insert(0, NewDocumentAction("Post", "", "", 32))
            ' the previews the import parts route (invalid rows; master then detail) get their buttons too
            _actions.Insert(2, NewDocumentAction("ShowMarked", "", "", 32))
            _actions.Insert(3, NewDocumentAction("ZView", "", "", 32))
        End If
        Return _actions
    End Function

    Protected Overrides Function CanExcecute(ByVal cmd As String) As Boolean
        Select Case cmd
            Case "Import", "TransferIn"
                ' Import and TransferIn are refused in PreviewOnly and FormData modes. Otherwise
                ' no value is returned here, so the decision falls through to the base class.
                If _workingMode = PostingMode.PreviewOnly Then Return False
                If _workingMode = PostingMode.FormData Then Return False
            Case "Post"
                If _workingMode = PostingMode.PreviewOnly Then Return False
                ' _list is typed Object, so Count is resolved late-bound. Post is enabled only
                ' when something has been read.
                If _list IsNot Nothing AndAlso _list.Count <> 0 Then Return True Else Return False
            Case "View", "Print"
                Return True
        End Select
        Return MyBase.CanExcecute(cmd)
    End Function

    Protected Overrides Sub RouteCommand(ByVal cmd As String)
        Try
            Select Case cmd
                Case "Escape"
                    If _workingMode = PostingMode.PreviewOnly Then
                        Me.Close()
                    Else
                        MyBase.RouteCommand(cmd)
                    End If
                Case "TransferIn", "Import"
                    ' Loading from a source is done only in ExternalFile mode; other modes ignore
                    ' the command.
                    If _workingMode <> PostingMode.ExternalFile Then Exit Select
                    Dim dlg As New AskDataSource
                    Try
                        If dlg.ShowDialog = DialogResult.OK Then
                            Me.Cursor = Cursors.WaitCursor
                            ' The dialog yields either a file name or a data table. A name ending
                            ' in xls or xlsx (for example "data.XLSX", with the True flag passed)
                            ' goes to ReadExcelFile, and any other name goes to ReadXmlFile.
                            If Not String.IsNullOrEmpty(dlg._fileName) Then
                                _IFileName = dlg._fileName
                                If _IFileName.MatchesRegExp("xls$|xlsx$", True) Then
                                    _list = ReadExcelFile()
                                Else
                                    _list = ReadXmlFile()
                                End If

                            ElseIf dlg._dt IsNot Nothing Then
                                ' A table is wrapped as the master of a new MasterDetailSet, which
                                ' later refreshes and ZView read from.
                                _dataset = New MasterDetailSet With {._master = dlg._dt}
                                _list = ReadMasterDetails()
                            End If

                            BindBO()
                            Me.Cursor = Cursors.Arrow

                        End If
                    Finally
                        ' The dialog is disposed whether or not the user confirmed or reading
                        ' threw.
                        If dlg IsNot Nothing Then dlg.Dispose()
                    End Try
                Case "Post"
                    If _workingMode = PostingMode.PreviewOnly Then Exit Select

                    ' The order is: before-posting commands, then the subclass's DoPosting, then
                    ' form flagging, then handling of the source file using the document
                    ' references that posting produced, and finally closing the part. A throw at
                    ' any step skips the rest.
                    Cursor = Cursors.WaitCursor
                    RunCommandBeforePosting()
                    DoPosting()
                    RunFormFlaggingAfterPosting(Nothing)
                    ProcessFileAfterImporting(GetDocLinkRefs)
                    Close()
                    Cursor = Cursors.Arrow
                Case "Select"

                Case "ZView"
                    ' Shows the master table, then the detail table, each as its own modal
                    ' preview.
                    If _dataset Is Nothing Then Exit Select
                    Using frmGrid As New PreviewDataTable(_dataset._master, "", "")
                        frmGrid.ShowDialog()
                    End Using
                    Using frmGrid As New PreviewDataTable(_dataset._detail, "", "")
                        frmGrid.ShowDialog()
                    End Using
                Case "ClearDown", "Clear"
                    ZClear()
                Case Else
                    MyBase.RouteCommand(cmd)
            End Select
        Catch ex As Exception
            ' Validation exceptions go to an error dialog; every other error is routed through
            ' SendMsg.
            If TypeOf ex Is Csla.Validation.ValidationException Then
                MsgBox.ShowError(ex)
            Else
                SendMsg(ex)
            End If
        End Try
        ' Resets the cursor here because an exception skips the resets inside the branches.
        Cursor = Cursors.Arrow

    End Sub
    Protected Sub BindBO()
        ' Automatic column creation is enabled only when the grid has no columns yet, so restored
        ' or predefined columns are kept when rebinding.
        If GridView1.Columns.Count > 0 Then
            GridView1.OptionsBehavior.AutoPopulateColumns = False
        Else
            GridView1.OptionsBehavior.AutoPopulateColumns = True
        End If
        GridControl1.DataSource = _list
    End Sub
    Public Overrides Sub RefreshUCPart()
        ' A master/detail source takes priority over a file name. For a file, only Excel is
        ' re-read; any other file just rebinds the current _list.
        If _dataset IsNot Nothing Then
            Try
                _list = ReadMasterDetails()
                BindBO()
            Catch ex As Exception
                SendMsg(ex)
            End Try
            Cursor = Cursors.Arrow
        ElseIf Not String.IsNullOrEmpty(_IFileName) Then
            Try
                Me.Cursor = Cursors.WaitCursor
                If _IFileName.MatchesRegExp("xls$|xlsx$", True) Then
                    _list = ReadExcelFile()
                End If
                BindBO()

            Catch ex As Exception
                MsgBox.ShowError(ex)
            End Try
            Me.Cursor = Cursors.Arrow
        Else
            MyBase.RefreshUCPart()
        End If
    End Sub

    Protected Sub ProcessFileAfterImporting(ByVal Refs As List(Of String))
        ' Nothing is done without a source file or without at least one reference from posting.
        ' The base GetDocLinkRefs returns an empty list, so by default the file is left untouched.
        If String.IsNullOrEmpty(_IFileName) OrElse Refs Is Nothing OrElse Refs.Count <= 0 Then Exit Sub
        Try
            Dim lex As LA.LEX = LA.LEX.GetLEX
            ' The settings object picks exactly one action: attach the file to the journal, else
            ' rename it, else delete it. Errors are only logged because posting has already
            ' finished.
            If lex.AttachedToJournal Then
                AttacheImportFileAfterSaving(Refs)
            ElseIf lex.RenameFile Then
                RenameImportFileAfterSaving()
            Else
                DeleteImportFileAfterSaving()
            End If
        Catch ex As Exception
            TextLogger.Log(ex)
        End Try
    End Sub
    Protected Sub RunCommandBeforePosting()
        If _list Is Nothing Then Exit Sub
        ' Commands are looked up by the object type held in _commandContext. Only active ones
        ' whose calling point contains "BeforePosting" are processed.
        Dim infoLst As CMDInfoList = CMDInfoList.GetCMDInfoListByObjType(_commandContext)

        For Each info As CMDInfo In infoLst
            If info.Status = ObjectStatus.Active AndAlso info.CallingPoint.Contains("BeforePosting") Then
                ProcessTransImport(info)
                ExceptionThower.BusinessRuleStop("Not implemented command for this action")
            End If
        Next
    End Sub
    Private Sub ProcessTransImport(ByVal info As CMDInfo)
        If _list Is Nothing Then Exit Sub
        ' The current list is converted into a single DataTable named after the leaf of
        ' _commandContext, then passed on in a one-item list.
        Dim dt As Data.DataTable = velvatix.BO.List2Table.CreateTable(_list, Leaf(_commandContext))
        Dim dt_lst As New List(Of Data.DataTable)
        dt_lst.Add(dt)
        ' Commands flagged SaveReport run through the template-based path; all others validate and
        ' update the business objects against _list.
        If info.SaveReport Then
            RunTemplateBaseCommand(info, dt_lst, Nothing)
        Else
            Validate_UpdateBO(info, dt_lst, _list)
        End If
    End Sub
    Protected Overridable Sub DoPosting()
        ' Subclasses must override this to post; the base version stops with a business-rule error
        ' naming the concrete type.
        ExceptionThower.BusinessRuleStop("Not implemented for {0} yet", Me.GetType.ToString)
    End Sub
    Protected Overridable Function GetDocLinkRefs() As List(Of String)
        ' Defaults to no references, which makes ProcessFileAfterImporting skip the file handling.
        Return New List(Of String)
    End Function
    Protected Overridable Function ReadExcelFile() As Object
        ' Returns Nothing when no file name is set. Subclasses override this to build _list from
        ' the workbook.
        If String.IsNullOrEmpty(_IFileName) Then Return Nothing
        ExceptionThower.BusinessRuleStop("Not implemented yet")
    End Function
    Protected Overridable Function ReadXmlFile() As Object
        If String.IsNullOrEmpty(_IFileName) Then Return Nothing
        ExceptionThower.BusinessRuleStop("Not implemented yet")
    End Function

    Protected Overridable Function ReadMasterDetails() As Object
        ' Returns Nothing when there is no dataset. Subclasses override this to build _list from
        ' the master/detail tables.
        If _dataset Is Nothing Then Return Nothing
        ExceptionThower.BusinessRuleStop("Not implemented yet")
    End Function
    Protected Overridable Sub ZClear()

    End Sub
    Public Overrides Sub OnNavigatedTo(args As INavigationArgs)
        Try
            MyBase.OnNavigatedTo(args)
            ' On navigation the list is rebuilt from the dataset only when it is missing or empty,
            ' so data already read is not reloaded. Errors are logged and raised as an alert.
            If _dataset IsNot Nothing AndAlso (_list Is Nothing OrElse _list.Count = 0) Then
                _list = ReadMasterDetails()
                BindBO()
            End If

        Catch ex As Exception
            TextLogger.Log(ex)
            Alert(ex.CreateVelvatixCmdArg)
        End Try
    End Sub
#End Region

    Private _actions As List(Of DevExpress.XtraBars.Docking2010.Views.WindowsUI.DocumentAction) = Nothing
    ''' <summary>
    ''' Holds whatever the reader methods return and is bound straight to the grid. Its Count is
    ''' accessed late-bound elsewhere.
    ''' </summary>
    Protected _list As Object
    ''' <summary>
    ''' Defaults to ExternalFile, the only mode in which Import loads data. Preview mode is set from
    ''' the command arguments on load.
    ''' </summary>
    Protected _workingMode As PostingMode = PostingMode.ExternalFile
    Protected _commandContext As String = String.Empty
    Protected _customTitle As String = String.Empty
    Private _dataName As String = "Import"

    Protected _dataset As MasterDetailSet

End Class
