' Hosts an editable business-object form inside a document part. The constructor works out the
' form definition and the record key from the command arguments. Load builds a BOUserForm from
' that definition and binds the record. After that, the Create, Save and Layout commands act on
' the bound object. _editMode is the shared state behind CanExcecute: SetModeFromBO derives it
' from the key and from whether the record is stored, and Create and Save move it on. MyActions
' may run before Load, so it fetches the record itself when none is held yet.
Imports velvatix.Helper
Imports velvatix.Helper.Context
Imports System.IO
Imports velvatix.BO
Imports DevExpress.XtraBars.Docking2010.Views.WindowsUI
Imports velvatix.BO.Forms
Imports DevExpress.XtraEditors.Controls
Imports velvatix.UI.Forms
Imports velvatix.UI.Extensions

Partial Public Class BOEditUC
    Inherits UCBase

    ''' <summary>
    ''' Class id used only by Create, and filled only when the shortcut matches; loading the record
    ''' goes through FormInfo.ObjectClassID instead.
    ''' </summary>
    Private _objectType As String = String.Empty
    ''' <summary>
    ''' Record key from the command's default parameter; an empty key puts the part in Blank mode.
    ''' Neither Create nor Save updates it.
    ''' </summary>
    Dim _currentId As String = String.Empty
    ''' <summary>
    ''' The record being edited; Save first reloads it from the form's binding source, then replaces
    ''' it with the object the save returns.
    ''' </summary>
    Dim _bo As IGenPartObject
    ''' <summary>
    ''' Drives CanExcecute; set from the record by SetModeFromBO, to CreatingBO by Create and to
    ''' ViewBO after a successful save.
    ''' </summary>
    Private _editMode As BOEditMode
    Dim _userform As BOUserForm = Nothing

    Dim _pbfCode As String = String.Empty
    ''' <summary>
    ''' Filled in the constructor from the shortcut, or later by FormInfo from _pbfCode.
    ''' </summary>
    Dim _forminfo As velvatix.BO.PBFInfo = Nothing
    ''' <summary>
    ''' A Nothing argument set is replaced with an empty one, so later reads of _args need no null
    ''' check. Form info, object class and form code come from the shortcut only when it matches
    ''' "velvatix.bo."; otherwise _pbfCode stays empty.
    ''' </summary>
    Public Sub New(Args As velvatixCmdArgs)
        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        _args = Args
        If (_args Is Nothing) Then
            _args = New velvatixCmdArgs()
        End If

        'CREATE NEW VIA COMMAND LINE 
        If _args.ShortCut.MatchesRegExp("^velvatix\.bo\.", True) Then
            _forminfo = PBFInfoList.GetPBFInfo_ForBO(_args.ShortCut)
            _objectType = _forminfo.ObjectClassID
            _pbfCode = _forminfo.PbfCode
        End If
        _currentId = _args.GetDefaultParameter
        ' Calling FormInfo here loads the form definition by code when the shortcut did not supply
        ' it.
        Me.SecurityKey = FormInfo.PermissionId
    End Sub

    Private Sub BOEditUC_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Order matters: LoadFormControls loads the record that SetModeFromBO then inspects, and
        ' Create needs _userform to exist.
        LoadFormControls()
        SetModeFromBO()
        ' A caller that asks for a new record (an editor's Plus button) gets the part creating one.
        If String.Equals(_args.GetValueByKey("action"), "Create", StringComparison.OrdinalIgnoreCase) Then RouteCommand("Create")
    End Sub

    ''' <summary>The saved record's key goes back to the caller (an editor's Plus button fills it in).</summary>
    Protected Overrides Sub SetOutputArgs()
        Dim b = GetBusinessObject()
        If b IsNot Nothing AndAlso Not b.IsNew Then _args._output = b.ToString()
    End Sub

    Private Sub SetModeFromBO()
        ' An empty key gives Blank, a stored record gives ViewBO, and a key with no stored record
        ' gives CreatingBO.
        If (String.IsNullOrEmpty(_currentId)) Then
            _editMode = BOEditMode.Blank
        ElseIf Not GetBusinessObject.IsNew Then
            _editMode = BOEditMode.ViewBO
        Else
            _editMode = BOEditMode.CreatingBO
        End If
    End Sub

    Private Function FormInfo() As PBFInfo
        ' Looked up once by form code and then cached in _forminfo.
        If _forminfo Is Nothing Then _forminfo = PBFInfoList.GetPBFInfo(_pbfCode)
        Return _forminfo
    End Function
    Public Overrides Function GetIdValue() As Object
        ' For example, form code "ABC" and record "1" give "REFORM:ABC:1" (another record opens its own window).
        Return String.Format("REFORM:{0}:{1}", _pbfCode, _currentId)
    End Function
    Public Overrides ReadOnly Property PartTitle() As String
        Get
            Dim retval As String = FormInfo.Descriptn
            ' Placeholders in the description are filled from the part dictionary; a description
            ' without any is returned as is.
            If (retval.GetBoxedVariables(True).Count > 0) Then
                retval = retval.DecorateWithDictionary(GetPartDictionary, True, String.Empty)
            End If
            Return retval
        End Get
    End Property


    Public Overrides Function MyActions() As List(Of DocumentAction)
        Dim allactions = MyBase.MyActions()

        ' A hosting window asks for the actions before Load: the record (and so the mode) is read here first.
        If _bo Is Nothing Then
            _bo = BOFactory.CreateNewIfNotExists(FormInfo.ObjectClassID, _currentId)
            SetModeFromBO()
        End If
        Dim bocmd() As String = _bo.myCommands
        ' Commands are walked in reverse and each is inserted at index 0, so they keep their own
        ' order ahead of the base actions. For commands Amend, Delete the list becomes Save,
        ' Amend, Delete, then the base actions.
        For Each s In bocmd.Reverse()
            Select Case s
                ' TransferIn is left out here because it is offered as a content-container action;
                ' separators and Examine get no button.
                Case "TransferIn"
                Case "Seperator", "|", "Examine"
                Case Else
                    allactions.Insert(0, NewDocumentAction(s, SatResourceProxy.ResStr(s), s, 32))
            End Select
        Next
        allactions.Insert(0, NewDocumentAction("Save", "", "", 32))

        Return allactions
    End Function

    Public Overrides Function MyContentContainerActions() As List(Of DelegateAction)
        Dim retval As New List(Of DelegateAction)

        ' The top edge gets Layout, Document and TransferIn; the bottom edge gets the export and
        ' print actions, each with a command path.
        retval.Add(NewDelegateAction(ActionEdge.Top, ActionType.Service, "Layout", "", "", 32))
        retval.Add(NewDelegateAction(ActionEdge.Top, ActionType.Service, "Document", "", "", 32))
        retval.Add(NewDelegateAction(ActionEdge.Top, ActionType.Service, "TransferIn", "", "", 32))
        retval.Add(NewDelegateAction(ActionEdge.Bottom, ActionType.Service, "Excel", String.Empty, "export/exporttoxls", 32))
        retval.Add(NewDelegateAction(ActionEdge.Bottom, ActionType.Service, "Pdf", String.Empty, "export/exporttopdf", 32))
        retval.Add(NewDelegateAction(ActionEdge.Bottom, ActionType.Service, "Print", String.Empty, "print/print", 32))
        Return retval
    End Function

    Protected Overrides Function CanExcecute(cmd As String) As Boolean
        Select Case cmd
            Case "Close"
                Return True
            Case "SaveForm", "Save"
                ' Saving is allowed only while a record is being created or edited.
                If _editMode = BOEditMode.CreatingBO OrElse _editMode = BOEditMode.EditingBO Then
                    Return True
                Else
                    Return False
                End If
            Case "Amend", "Delete", "TransferIn", "TransferOut"
                ' Record-level commands are refused while an edit is open and left to the base
                ' only for a viewed or saved record; Blank and Deleting refuse them.
                If _editMode = BOEditMode.CreatingBO OrElse _editMode = BOEditMode.EditingBO Then
                    Return False
                ElseIf _editMode = BOEditMode.ViewBO OrElse _editMode = BOEditMode.SavedBO Then
                    Return MyBase.CanExcecute(cmd)
                Else
                    Return False
                End If
            Case "Create"
                ' Create is refused while creating, editing or deleting; in any other mode the
                ' base decides.
                If _editMode = BOEditMode.CreatingBO OrElse _editMode = BOEditMode.EditingBO Then
                    Return False
                ElseIf _editMode = BOEditMode.EditingBO OrElse _editMode = BOEditMode.DeletingBO OrElse _editMode = BOEditMode.CreatingBO Then
                    Return False
                Else
                    Return MyBase.CanExcecute(cmd)
                End If

            Case Else
                ' Any other command is refused while an edit is open.
                If _editMode = BOEditMode.CreatingBO OrElse _editMode = BOEditMode.EditingBO Then
                    Return False
                Else
                    Return MyBase.CanExcecute(cmd)
                End If
        End Select
    End Function


    Protected Overrides Sub RouteCommand(ByVal cmd As String)
        Try
            Select Case cmd
                Case "Create"
                    ' The new record has an empty key and takes every argument value as a preset,
                    ' whereas LoadFormControls uses only the non-empty ones; _currentId stays as
                    ' it was.
                    _editMode = BOEditMode.CreatingBO
                    _bo = BOFactory.NewBO(_objectType, String.Empty)
                    BOFactory.ApplyPreset(_bo, _args.GetDictionary)
                    _userform.BindBO(_bo)
                Case "Save", "SaveForm"
                    ' The object is read back from the form's binding source, so the edits made in
                    ' the form are what gets saved.
                    _bo = _userform._bindingSource.DataSource
                    If Me.GetBusinessObject.IsSavable Then
                        Dim savableBO = TryCast(_bo, Csla.Core.ISavable)
                        If savableBO IsNot Nothing Then
                            ' Csla's Save returns the saved object, which is rebound in place of
                            ' the old one.
                            _bo = savableBO.Save
                            _userform.BindBO(_bo)
                            _editMode = BOEditMode.ViewBO
                        End If
                    Else
                        ' An invalid record is not saved; the alert lists its broken rules and the
                        ' mode is left unchanged.
                        Alert(velvatix.Helper.velvatixCmdArgs.NewTextAlert(SatResourceProxy.ResStr("'{0}' is not valid. Please check validation data:{1} {2}"),
                                                                 SatResourceProxy.ResStr(FormInfo.ObjectClassID.Leaf),
                                                                 Environment.NewLine,
                                                                 GetBusinessObject.BrokenRulesCollection.ToString))
                    End If
                Case "Layout"
                    _userform.FLC.ShowCustomizationForm()
                Case Else
                    MyBase.RouteCommand(cmd)
            End Select

        Catch ex As Exception
            ' Any failure is reported through SendMsg; the cursor is reset afterwards in both
            ' cases.
            SendMsg(ex)
        End Try
        Me.Cursor = Cursors.Arrow
    End Sub

    Protected Overrides Sub RefreshUICallBack(Sender As Object, e As FormClosingEventArgs)
        ManualRefreshUIPart()
    End Sub

    Public Sub ManualRefreshUIPart()
        Try
        Catch ex As Exception
            SendMsg(ex)
        End Try
    End Sub


    Public Overrides Sub SaveLayout()
        _userform.SaveLayout()
        ' In debug or design mode the parent form is told where the layout goes and debug mode is
        ' switched off; design mode is left as is.
        If velvatixContext.DebugMode OrElse velvatixContext.DesignMode Then
            Dim parent = Me.GetParent(Of FORMUC)()
            If (parent IsNot Nothing) Then
                parent.SendMsg("Form layout will be saved to Database in Debug Mode. In working mode layout is saved to local file")
            End If
            velvatixContext.DebugMode = False
            Me.Alert(velvatixCmdArgs.NewTextAlert("Debug mode is off"))
        End If
    End Sub

    Protected Overrides Sub RestoreLayout()
    End Sub
    Private Sub LoadFormControls()
        ' Only non-empty argument values serve as presets here.
        Dim ncdic = _args.GetNonEmptyDictionary
        ' The record is fetched or created for the key before the form is built, so presets go
        ' onto it before binding.
        _bo = BOFactory.CreateNewIfNotExists(FormInfo.ObjectClassID, _currentId)
        ' A record that is not stored yet starts with the command's values (its presets).
        If GetBusinessObject() IsNot Nothing AndAlso GetBusinessObject().IsNew Then BOFactory.ApplyPreset(_bo, ncdic)

        _userform = New BOUserForm(FormInfo)

        ' Earlier content is cleared so that the part shows only the user form, docked to fill it.
        Me.Controls.Clear()
        Me.Controls.Add(_userform)
        _userform.Dock = Windows.Forms.DockStyle.Fill
        _userform.RenderUserForm()
        _userform.BindBO(_bo)
    End Sub

End Class
