' A base user control that binds a worksheet list object (_List) to a DevExpress grid, saves and
' restores the grid's layout, and turns toolbar and user-defined commands into grid actions. On
' Load the list is bound, the UI is localized and a saved layout is restored, with subclass
' default columns used if restoring fails. SaveLayout, RestoreLayout and ResetLayout all key the
' stored layout by GetLayoutCode. MyContentContainerActions adds one action per named command of
' the first item's type, and each action calls back into RouteCommand. RouteCommand handles
' "cmd_"-prefixed user commands and a fixed set of names, and passes anything else to the base.
' Subclasses fill in hooks such as Get_DefaultLayout, FlexcelOuput, UCReset and DesignQuery.
Imports DevExpress.XtraGrid.Views.Grid
Imports velvatix.Helper
Imports velvatix.UI.Extensions

''' <summary>
''' velvatix base cotainer with a grid control embedded
''' </summary>
''' <remarks></remarks>
Public Class UCSheet
    Inherits UCBase
#Region "Public Members"

    ''' <summary>
    ''' When True, each selection change reports how many documents are stored for the focused row's
    ''' document-link reference.
    ''' </summary>
    Private _EnableDocLinkTracker As Boolean = False
    ''' <summary>
    ''' The worksheet bound as the grid's DataSource. Load checks it for Nothing, but PartTitle,
    ''' Image and GetLayoutCode use it without a check.
    ''' </summary>
    Protected WithEvents _List As BO.IQueryWorkSheet
    ''' <summary>
    ''' Query definition. A system query ("SYSTM" DAG) that still exists supplies the layout code,
    ''' and the query-design methods save it and merge filters into it.
    ''' </summary>
    Protected _qd As BO.SQLBuilder.QD = Nothing
    Protected _alwaysShowSelectColumn As Boolean
    ''' <summary>
    ''' When False, starting an edit on a row locked by another user shows a warning.
    ''' </summary>
    Protected _allowEditLockedRow As Boolean = False
#End Region
#Region "Design Features -- ByPass "
    ''' <summary>
    ''' This constructor is "expected" by the Visual Studio .Net designer, even though in one instance
    ''' it will never be used (within the designer), the _args should always be null
    ''' </summary>
    ''' <remarks></remarks>
    Protected Sub New()
        MyBase.New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub
#End Region
    ''' <summary>
    ''' Stores the command arguments in the inherited _args field. The protected parameterless
    ''' constructor leaves _args unset.
    ''' </summary>
    Public Sub New(ByVal Args As Helper.velvatixCmdArgs)
        MyBase.New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        _args = Args

    End Sub


    ''' <summary>
    ''' Runs the steps in a fixed order: editing is disabled, grid painting is suspended, the list
    ''' is bound, the UI is localized and the layout is applied, and only then is the update ended.
    ''' </summary>
    Private Sub UISheet_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        If Not Me.DesignMode Then
            GridView1.OptionsBehavior.Editable = False
            GridView1.BeginUpdate()
            ' EndUpdate must be called here too, so that the earlier BeginUpdate is balanced
            ' before the early exit.
            If _List Is Nothing Then
                SendMsg(SatResourceProxy.ResStr("NoDataFound"))
                GridView1.EndUpdate()
                Exit Sub
            End If
            GridControl1.DataSource = _List

            Localization.LocalizeUI(Me, "")

            Try
                RestoreLayout()                        ' Restore the saved user layout for the datagrid
            Catch ex As Exception

                ' If the default layout also fails, the error is swallowed so the control still
                ' loads with whatever columns exist.
                Try
                    GridView1.Decorate_As_UCSheet()
                    GridView1.ArrangeMyColumnsWithLayout(Get_DefaultLayout)
                Catch ex2 As Exception


                End Try
            End Try
            ' This runs after both a successful restore and the fallback path, so the default
            ' decoration always applies.
            GridView1.DecorateMeWithLayout(Get_DefaultLayout)

            GridView1.EndUpdate()
            ' Set after binding, so any later change of DataSource keeps the columns that were
            ' just arranged.
            GridView1.OptionsBehavior.AutoPopulateColumns = False
        End If

        ' This check sits outside the DesignMode test, so the select column can also appear in the
        ' designer.
        If _alwaysShowSelectColumn Then
            GridView1.ShowSelectColumn()
        End If
        GridView1.MoveFirst()
    End Sub

    ''' <summary>
    ''' Rebinds the current _List. A binding error is reported through SendMsg instead of being
    ''' thrown.
    ''' </summary>
    Protected Overridable Sub BindBO()
        Try
            GridControl1.DataSource = _List
        Catch ex As Exception
            SendMsg(ex)
        End Try

    End Sub


    ''' <summary>
    ''' Localized caption taken from the last segment (Leaf) of the list's full name.
    ''' </summary>
    Public Overrides ReadOnly Property PartTitle As String
        Get
            Return SatResourceProxy.ResStr(Leaf(_List.myFullName))
        End Get
    End Property

    Public Overridable ReadOnly Property Image As Image
        Get
            Return BO.ResourceProxy.GetImg(_List.IconName, Nothing)
        End Get
    End Property
    ''' <summary>
    ''' Must be redefined in the case of using custom Layout and should rely on the _args.Id parameter
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Overridable Function GetMyColumnSet() As BO.GridExCol()
        ' Default column set, found by the same code that identifies the saved layout.
        Return BO.GridInitialLayout.GetGridExColById(GetLayoutCode)
    End Function
    ''' <summary>
    ''' Picks the layout key in priority order: a temporary _layoutCode, then a system query's id,
    ''' then the list's isolated file name, and last "Layout_" plus the id. For example, id 42 with
    ''' no isolated name gives "Layout_42".
    ''' </summary>
    Protected Overrides ReadOnly Property GetLayoutCode As String
        Get
            'In case we had a temporary layout name
            If Not String.IsNullOrEmpty(_layoutCode) Then Return _layoutCode


            'Normal processing based on _qd and list
            If Not _qd Is Nothing AndAlso _qd.DAG = "SYSTM" AndAlso BO.SQLBuilder.QD.Exists(_qd.QdId) Then
                Return _qd.QdId
            End If

            If String.IsNullOrEmpty(_List.IsolatedFileName) Then
                Return String.Format("Layout_{0}", GetIdValue().ToString)
            Else
                Return _List.IsolatedFileName
            End If


        End Get
    End Property
    ''' <summary>
    ''' Returns Nothing in this class. Subclasses return column definitions, which Load passes to
    ''' ArrangeMyColumnsWithLayout and DecorateMeWithLayout.
    ''' </summary>
    Protected Overridable Function Get_DefaultLayout() As BO.GridExCol()

        Return Nothing
    End Function
    ''' <summary>
    ''' Wraps the grid layout and the custom editor settings in a single XML element and uploads it
    ''' under the layout code. Any failure is only logged, so closing the control is never
    ''' interrupted.
    ''' </summary>
    Public Overrides Sub SaveLayout()
        Try


            Dim gs, es As String
            gs = GridView1.SaveLayoutToString
            es = GridView1.SaveCustomEditorsToString
            ' The element names grid and editors must match the ones RestoreLayout reads back.
            Dim data = <UCSheetLayout code=<%= GetLayoutCode %>>
                           <grid><%= gs %></grid>
                           <editors><%= es %></editors>
                       </UCSheetLayout>
            Dim rp As New BO.LayoutRepository
            rp.UploadLayout(GetLayoutCode, data.ToString)
        Catch ex As Exception
            Helper.TextLogger.Log(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Has no error handling of its own. A parse or restore exception reaches Load, which then
    ''' applies the default layout. An empty stored value restores nothing.
    ''' </summary>
    Protected Overrides Sub RestoreLayout()
        Dim sd As String
        Dim rp As New BO.LayoutRepository
        sd = rp.GetLayout(GetLayoutCode)
        If Not String.IsNullOrEmpty(sd) Then
            Dim da = XElement.Parse(sd)
            ' The descendant axis (...) finds the grid and editors elements written by SaveLayout.
            GridView1.RestoreLayoutFromString(da...<grid>.Value)
            GridView1.RestoreCustomEditorsFromString(da...<editors>.Value)
        End If
    End Sub
    Public Overrides Sub ResetLayout()
        ' Turns off save-on-close so that closing the control does not write the current layout
        ' back over the reset one.
        Me._SaveLayoutOnClose = False
        Dim rp As New BO.LayoutRepository
        rp.ResetLayout(GetLayoutCode)
    End Sub

    Public Overrides Function MyActions() As List(Of DevExpress.XtraBars.Docking2010.Views.WindowsUI.DocumentAction)
        Dim Obactions = MyBase.MyActions

        Return Obactions
    End Function

    Public Overrides Function MyContentContainerActions() As List(Of DevExpress.XtraBars.Docking2010.Views.WindowsUI.DelegateAction)
        Dim Obactions = MyBase.MyContentContainerActions
        ' User-defined commands are added after the base actions, so they appear after them in the
        ' list.
        AddUserDefinedCommands(Obactions)
        Return Obactions
    End Function

    Protected Overrides Function CanExcecute(ByVal cmd As String) As Boolean
        Return MyBase.CanExcecute(cmd)
    End Function

    ''' <summary>
    ''' Command lookup uses the schema name of the first item's type, so it assumes every item in
    ''' the list has that type. Nothing is added when _List is Nothing, is not an IList, or is
    ''' empty.
    ''' </summary>
    Private Sub AddUserDefinedCommands(ByVal ActionList As List(Of DevExpress.XtraBars.Docking2010.Views.WindowsUI.DelegateAction))
        If Not _List Is Nothing AndAlso TypeOf (_List) Is IList AndAlso CType(_List, IList).Count > 0 Then
            Dim _object As Object, _appcmdList As BO.CMDInfoList
            _object = CType(_List, IList)(0)
            _appcmdList = BO.CMDInfoList.GetCMDInfoListByObjType(_object.GetType.ToClassSchemaName)


            'retrieve the list that can be applied to the queried data
            Dim _apcmds = (From _cmd In _appcmdList _
                           Where Not String.IsNullOrEmpty(_cmd.ButtonName)).ToList

            If _apcmds.Count > 0 Then

                ' Each action's lambdas capture this iteration's cmd and cmdName. CanExecute is
                ' read from the command object when the action is evaluated, and running the
                ' action routes "cmd_" plus the button name.
                For Each cmd In _apcmds
                    Dim cmdName = String.Format("cmd_{0}", cmd.ButtonName)
                    'Create actions
                    Dim ActionCommand = New DevExpress.XtraBars.Docking2010.Views.WindowsUI.DelegateAction(Function() cmd.CanExecute,
                                                                                          Sub() RouteCommand(cmdName))
                    ActionCommand.Caption = SatResourceProxy.ResStr(cmd.ButtonName)
                    Dim img = BO.ResourceProxy.GetImg(cmd.IconName, Nothing)
                    ' Commands without a resolvable icon fall back to a gray "next" arrow.
                    ActionCommand.Image = If(img Is Nothing, ResImg_DX_Gray("arrows/next", 32), img)
                    ActionCommand.Edge = DevExpress.XtraBars.Docking2010.Views.WindowsUI.ActionEdge.Right
                    ActionCommand.Type = DevExpress.XtraBars.Docking2010.Views.WindowsUI.ActionType.Navigation
                    If Not ActionList.Contains(ActionCommand) Then ActionList.Add(ActionCommand)
                Next

            End If
            'put here script commands
            If _apcmds.Count < _appcmdList.Count Then
                Dim cmdName = String.Format("Command")
                'Create actions
                Dim ActionCommand = New DevExpress.XtraBars.Docking2010.Views.WindowsUI.DelegateAction(Function() True,
                                                                                      Sub() RouteCommand("Command"))
                ActionCommand.Caption = SatResourceProxy.ResStr("Command")
                ActionCommand.Image = ResImg_DX_Gray("arrows/next", 32)
                ActionCommand.Edge = DevExpress.XtraBars.Docking2010.Views.WindowsUI.ActionEdge.Right
                ActionCommand.Type = DevExpress.XtraBars.Docking2010.Views.WindowsUI.ActionType.Navigation
                If Not ActionList.Contains(ActionCommand) Then ActionList.Add(ActionCommand)

            End If
        End If
    End Sub
    ''' <summary>
    ''' Splits commands into user-defined ones (prefixed "cmd_") and named ones. The cursor is reset
    ''' to Arrow afterwards on every path, including errors, because the catch only reports the
    ''' exception.
    ''' </summary>
    Protected Overrides Sub RouteCommand(ByVal cmd As String)
        If Me.DesignMode Then Exit Sub
        Try
            If cmd.StartsWith("cmd_") Then
                'User defined command
                Dim olist As List(Of Object) = GridView1.GetSelectedDataItems(Of Object)
                If olist.Count > 0 Then

                    'retrieve the corresponding command
                    Dim _apcmds = (From _cmd In BO.CMDInfoList.GetCMDInfoListByObjType(olist(0).GetType.ToClassSchemaName)
                                       Where Not _cmd.IsSuspended).ToList

                    If _apcmds.Count > 0 Then
                        ' Strips only the leading prefix, so "cmd_Approve" becomes "Approve" and
                        ' is compared with ButtonName.
                        Dim _cmdName = System.Text.RegularExpressions.Regex.Replace(cmd, "^cmd_", String.Empty)
                        If Not String.IsNullOrEmpty(_cmdName) Then
                            For Each _c In _apcmds
                                If _c.ButtonName = _cmdName Then
                                    'Exec the command

                                    If _c.Status = 1 Then
                                        SendMsg(SatResourceProxy.ResStr("Selected Command is closed"))
                                    ElseIf _c.Status = 2 Then
                                        SendMsg(SatResourceProxy.ResStr("Selected command is suspended"))
                                    Else
                                        RunUserDefinedCommand(_c, olist)
                                        If _c.RefreshAfterRunning Then RefreshUCPart()
                                    End If
                                    ' Only the first command whose button name matches is run.
                                    Exit For


                                End If
                            Next
                        End If



                    Else
                        SendMsg(SatResourceProxy.ResStr("No command defined for selected record"))
                    End If
                Else
                    SendMsg(SatResourceProxy.ResStr("Please select row before launching the command"))
                End If

            Else

                Select Case cmd
                    Case "Command"
                        'user is launching a script command for the grid data
                        Dim olist As List(Of Object) = GridView1.GetSelectedDataItems(Of Object)
                        If olist.Count > 0 Then


                            'retrieve the corresponding command
                            Dim _appcmds As BO.CMDInfoList
                            ' This picker lists every command for the type, including those that
                            ' already have their own button.
                            _appcmds = BO.CMDInfoList.GetCMDInfoListByObjType(olist(0).GetType.ToClassSchemaName)
                            If _appcmds.Count > 0 Then
                                Dim BOCmdId = ValueSelector.SelectID(_appcmds, SatResourceProxy.ResStr("Please select command"), "", Nothing)
                                ' An empty id from the selector leaves the command unrun, and no
                                ' message is shown.
                                If Not String.IsNullOrEmpty(BOCmdId) Then

                                    Dim BOCmd = BO.CMDInfoList.GetCMDInfoByID(BOCmdId)
                                    If BOCmd.Status = 1 Then
                                        SendMsg(SatResourceProxy.ResStr("Selected Command is closed"))
                                    ElseIf BOCmd.Status = 2 Then
                                        SendMsg(SatResourceProxy.ResStr("Selected command is suspended"))
                                    Else
                                        RunUserDefinedCommand(BOCmd, olist)
                                        If BOCmd.RefreshAfterRunning Then RefreshUCPart()
                                    End If

                                End If

                            Else
                                SendMsg(SatResourceProxy.ResStr("No command defined for selected record"))
                            End If
                        Else
                            SendMsg(SatResourceProxy.ResStr("Please select row before launching the command"))
                        End If


                    ' The category is the full .NET type name of the first list item. The report
                    ' is built only when the dataset has more than one table, so a single table
                    ' gives "No audit data found".
                    Case "ReportAudit"
                        Dim _df As List(Of DataTable) = Nothing
                        Dim fName As String = String.Empty
                        If TypeOf (Me._List) Is IList AndAlso (CType(Me._List, IList)).Count > 0 Then
                            Dim obj = (CType(Me._List, IList))(0)

                            fName = String.Format("AuditReport_{0}", obj.GetType.ToString)
                            Me.Cursor = Cursors.WaitCursor
                            Dim _reporter = BO.ALOGInfoList.GetLogForCategory(obj.GetType.ToString)

                            _df = _reporter.GetMyReportDataset()
                            If _df.Count > 1 Then
                                Dim _rfbn = BO.FlexelReporter.CreateReportFile(_df, fName, Nothing)
                                Process_Launcher.Process_Start(_rfbn)
                                SendMsg(SatResourceProxy.ResStr("Audit data has been report to the Excel file {0}. Openning {0} ..."), _rfbn.FileName)
                            Else
                                SendMsg(SatResourceProxy.ResStr("No audit data found"))
                            End If
                        End If

                    ' These names take no action in this class and are not passed to the base.
                    Case "Reset", "ClearDown"

                    Case "Exit", "Close"
                        ' The base handles closing first, and then every lock held through the
                        ' list is released.
                        MyBase.RouteCommand(cmd)
                        If Not _List Is Nothing Then _List.UnlockAll()
                    Case "Print"
                        GridView1.ShowPrintPreview()
                    Case "Report", "Excel", "ExcelF", "Word"
                        ' In this class FlexcelOuput only reports that no report is defined.
                        ' Subclasses provide the output.
                        FlexcelOuput(cmd)
                    Case "Refresh"
                        'call refresh
                        RefreshUCPart()
                    Case "Setup"
                        GridView1.ShowCustomization()
                    Case "Amend", "AmendDetails"

                    ' Reads the reference and transaction type from the focused row when that row
                    ' is a document link. It opens the document view ("DQUI") only when the
                    ' reference is not empty.
                    Case "Document" 'The case of having attached documents, "Documents" can be viewed in the right order
                        If _List Is Nothing Then Exit Select
                        Dim dt = GridView1.GetCurrentDataItem(Of BO.IDocLink)

                        ' A row that keeps no document link has no reference either.
                        Dim pbA As New BO.DM.DQ_ParamsBag With {.Reference = If(dt Is Nothing, String.Empty, dt.Get_DOL_Reference), .TransType = If(dt Is Nothing, String.Empty, dt.Get_TransType)}

                        If Not String.IsNullOrEmpty(pbA.Reference) Then
                            SendCmd(New Helper.velvatixCmdArgs("DQUI", pbA), Nothing)
                        Else
                            SendMsg(SatResourceProxy.ResStr("Document Link Reference is empty"))
                        End If
                    Case "Select"
                        GridView1.ShowSelectColumn()
                    Case "PostRevision", "Post"
                        'Postion all non marked for posting transaction to zero
                        Dim itr As Integer = _List.PostRevision(False)
                        RefreshUCPart()
                        SendMsg(SatResourceProxy.ResStr("Result_PostRevision") & itr & " - records")
                    Case "Escape"

                        ' Edits are cancelled only when the list is a Csla BusinessBase. After
                        ' that the UCReset hook always runs.
                        If TypeOf (Me._List) Is Csla.Core.BusinessBase Then
                            Dim _cList = CType(Me._List, Csla.Core.BusinessBase)
                            _cList.CancelEdit()
                        End If
                        UCReset()

                    Case "cmnResetLayout"
                        ResetLayout()
                    Case Else
                        MyBase.RouteCommand(cmd)
                End Select
            End If

        Catch ex As Exception
            SendMsg(ex)
        End Try
        Me.Cursor = Cursors.Arrow
    End Sub
    ''' <summary>
    ''' Default output hook. It only sends a message naming this part's title.
    ''' </summary>
    Protected Overridable Sub FlexcelOuput(ByVal cmd As String)
        SendMsg("Flexcel Report is not defined for {0}", PartTitle)
    End Sub
    ''' <summary>
    ''' To be redefine if you want to automate some operation before clearing the UISheet
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overridable Sub UCReset()
        'User defined operations.
        'Place code, that should be run before clearing all the UISheet
        'here

    End Sub

    ''' <summary>
    ''' Re-enables grid editing, which Load turns off.
    ''' </summary>
    Protected Overridable Sub UCAmend()
        GridView1.OptionsBehavior.Editable = True

    End Sub
#Region "safety --- what if the user switches direclty rows without leaving the editing cell, on big table like JIT this is a problem"

    Private _currentReference As String = String.Empty

    ''' <summary>
    ''' Only warns when a locked row is about to be edited. The editor arguments are left unchanged.
    ''' Negative row handles, such as group rows, are skipped.
    ''' </summary>
    Private Sub GridEX1_EditingCell(ByVal sender As Object, ByVal e As DevExpress.XtraGrid.Views.Grid.CustomRowCellEditEventArgs) Handles GridView1.CustomRowCellEditForEditing
        If e.RowHandle < 0 Then Exit Sub
        If Not _allowEditLockedRow Then


            Dim _objectrow As BO.ILockable = TryCast(GridView1.GetRow(e.RowHandle), BO.ILockable)
            If Not _objectrow Is Nothing AndAlso _objectrow.isLocked Then
                If Not String.IsNullOrEmpty(_objectrow.LockingMessage) Then
                    SendMsg(_objectrow.LockingMessage)
                Else
                    SendMsg(SatResourceProxy.ResStr("Line is locked by user {0}. Please wait until user {0} finished editing"), _objectrow.isLockedBy)
                End If

            End If
        End If
    End Sub

    ''' <summary>
    ''' _currentReference keeps the last reference, so the document count is queried only when the
    ''' reference changes. Rows that are not document links give an empty reference.
    ''' </summary>
    Protected Overridable Sub GridEX1_SelectionChanged(ByVal sender As Object, ByVal e As DevExpress.Data.SelectionChangedEventArgs) Handles GridView1.SelectionChanged
        If _EnableDocLinkTracker Then

            Dim DataItem = GridView1.GetFocusedRow
            If DataItem Is Nothing Then Exit Sub
            Dim Reference As String = String.Empty
            If TypeOf DataItem Is BO.IDocLink Then
                Reference = DirectCast(DataItem, BO.IDocLink).Get_DOL_Reference
            End If

            If Not _currentReference.Equals(Reference) Then
                _currentReference = Reference
                'Retrieve how many documents are stored for this reference
                Dim ndocs As Integer = BO.DM.DOLs.GetNumberOfDOLs_ByReference(_currentReference)
                If ndocs = 0 Then
                    SendMsg(String.Format(SatResourceProxy.ResStr("{0} has no document attached yet"), _currentReference))
                Else
                    SendMsg(String.Format(SatResourceProxy.ResStr("There are {0} document(s) attached to {1}"), ndocs, _currentReference))
                End If
            End If
        End If
    End Sub

    Private Sub GridEX1_MouseDoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles GridView1.DoubleClick
        ' A double-click routes to "Select", which shows the selection column.
        RouteCommand("Select")
    End Sub

    Private Sub GridView1_PopupMenuShowing(sender As Object, e As DevExpress.XtraGrid.Views.Grid.PopupMenuShowingEventArgs) Handles GridView1.PopupMenuShowing
        GridView_PopupMenuShowing(sender, e)
    End Sub
#End Region
#Region "Icons fot Cell"

    ''' <summary>
    ''' Cache of icons per column name. It is built on first use and then reused for the life of the
    ''' control.
    ''' </summary>
    Private _columnIcons As Dictionary(Of String, List(Of BO.ICONInfo)) = Nothing


    ''' <summary>
    ''' Loads icons only for columns that are flagged HavingIcon and are also present in the grid.
    ''' Each name is fetched once, even if the column set lists it more than once.
    ''' </summary>
    Private Sub FillColumnIcons()
        _columnIcons = New Dictionary(Of String, List(Of BO.ICONInfo))
        Dim cols = GetMyColumnSet()
        'Load IComfoList for displayed columns
        Dim x = (From col In GridView1.Columns Select col.FieldName).ToList
        For Each col In cols
            Dim n As String = col.Name
            If col.HavingIcon AndAlso x.Contains(n) Then
                If Not _columnIcons.ContainsKey(n) Then
                    _columnIcons.Add(n, BO.ICONInfoList.GetICONs_ByColumnName(n))
                End If

            End If

        Next
    End Sub

    ''' <summary>
    ''' Fills the cache lazily. Once filled, it is not rebuilt, even if the grid's columns change
    ''' later.
    ''' </summary>
    Private Function GetColumnIcons() As Dictionary(Of String, List(Of BO.ICONInfo))
        If _columnIcons Is Nothing Then
            FillColumnIcons()
        End If
        Return _columnIcons
    End Function
#End Region
#Region "Query Design"
    Protected Overridable Sub DesignQuery()
        'place here code in order to design user query (_qd)
        'See the GridWithFilterFacility


    End Sub
    ''' <summary>
    ''' The key is the user code and the id, so user code "U1" with id 7 gives "U1_7". Each user
    ''' keeps a separate saved query per sheet.
    ''' </summary>
    Protected Overridable Function Get_Key_Of_Saved_QD() As String
        Return String.Format("{0}_{1}", velvatix.Helper.Context.velvatixContext.CurrentUserCode, Me.GetIdValue().ToString)
    End Function

    ''' <summary>
    ''' Replaces the current query's non-critical filters with the saved ones. Fixed and forced-AND
    ''' filters are not copied. Nothing changes unless both a saved query and _qd exist.
    ''' </summary>
    Protected Sub SwapNonCriticalFilter()
        Dim _savedqd As BO.SQLBuilder.QD = BO.SQLBuilder.QDFactory.Load_Query(Get_Key_Of_Saved_QD)
        If _savedqd Is Nothing OrElse _qd Is Nothing Then Exit Sub
        _qd.RemoveNoncriticalFilters()

        Dim _NCF = (From flt In _savedqd.Filters Where Not flt._IsFixFilter AndAlso Not flt._forcedAND).ToList
        For Each f In _NCF
            _qd.AddFilter(f)
        Next

    End Sub
    ''' <summary>
    ''' Stores the compressed XML of _qd under the same key that SwapNonCriticalFilter loads from.
    ''' </summary>
    Protected Overridable Sub SaveUserQuery()

        ' The query is saved only when there is one and the id's text is not empty.
        If Not _qd Is Nothing AndAlso Not String.IsNullOrEmpty(Me.GetIdValue().ToString) Then
            Dim qdkey As String = Get_Key_Of_Saved_QD()
            Dim r As New BO.RFMSCRepository
            r.SaveToRepository(qdkey, velvatix.Helper.Compressor.Compress(_qd.ToXElement("", "").ToString), False)


        End If
    End Sub

#End Region

End Class
