Imports velvatix.BO

''' <summary>
''' The part that hosts a generated form (a UserForm): the command's default parameter is the form code (PBF); the
''' form's buttons and lookups run their URL commands through this part.
''' Opened by a command ("FORMUC?&lt;form code&gt;", "pfdataid=&lt;id&gt;" for saved form data), it shows the form's template as
''' an XlsUserForm (a WorkSheetUserForm when the form's format says "sheet"), saves it to its form data (PFD), prints
''' or exports it and runs the form's actions (PFA). A form that cannot be built shows an ErrorForm.
''' </summary>
Public Class FORMUC
    Inherits UCBase

    Protected _form As Forms.UserForm
    Private _pbfInfo As PBFInfo
    Private _pfd As PFD

    Public Sub New(args As velvatixCmdArgs)
        MyBase.New(args)
        If _args Is Nothing Then _args = New velvatixCmdArgs()
        Dim code = _args.GetValueByKey("pbformcode", _args.GetDefaultParameter())
        Dim id = _args.GetValueByKey("pfdataid", String.Empty).ToInteger()
        If id > 0 Then _pfd = PFD.GetPFD(id)
        If _pfd IsNot Nothing Then code = _pfd.PbfCode
        _pbfInfo = If(PBFInfoList.GetPBFInfo(code), RegisterTemplate(code))
        If _pfd Is Nothing Then _pfd = PFD.NewPFD(_pbfInfo.PbfCode)
        SecurityKey = _pbfInfo.PermissionId
    End Sub

    ''' <summary>
    ''' A template "&lt;code&gt;.xlsx" in the template folder that no form (PBF) names yet becomes a form of that code (its
    ''' rules in the range "Validation"); without a template the code gives an undefined form (shown as an error).
    ''' </summary>
    Private Shared Function RegisterTemplate(code As String) As PBFInfo
        Dim info As New PBFInfo With {.PbfCode = code, .Descriptn = code}
        If String.IsNullOrEmpty(code) OrElse Not IO.File.Exists(FlexcelRepository.GetTemplateName(code)) Then Return info
        Dim t = DataStore.Load("PBF")
        For Each c In {"PbfCode", "Descriptn", "ObjectClassID", "PermissionId", "ReportTemplate", "ValidationRange", "FormRange", "FormFormat"}
            If Not t.Columns.Contains(c) Then t.Columns.Add(c, GetType(String))
        Next
        Dim r = t.NewRow()
        r("PbfCode") = code : r("Descriptn") = code : r("ReportTemplate") = code : r("ValidationRange") = "Validation"
        r("ObjectClassID") = "" : r("PermissionId") = "" : r("FormRange") = "" : r("FormFormat") = "xlsx"
        t.Rows.Add(r)
        DataStore.Save(t)
        Return PBFInfoList.GetPBFInfo(code)
    End Function

    Public Overrides Function GetIdValue() As Object
        Return String.Format("FORM:{0}:{1}", _pbfInfo.PbfCode, _pfd.Id)
    End Function

    Public Overrides ReadOnly Property PartTitle As String
        Get
            Return If(_pfd.IsNew, _pbfInfo.Descriptn, String.Format("{0} #{1}", _pbfInfo.Descriptn, _pfd.Id))
        End Get
    End Property

    Private Sub FORMUC_Load(sender As Object, e As EventArgs) Handles Me.Load
        If _form Is Nothing Then LoadForm()
    End Sub

    ''' <summary>Builds the form of the form data; a form data, template or form that cannot be read shows an ErrorForm.</summary>
    Private Sub LoadForm()
        Dim form As Forms.UserForm
        Try
            If PBFInfoList.GetPBFInfo(_pbfInfo.PbfCode) Is Nothing Then ExceptionThower.BusinessRuleStop("Form {0} is not defined", _pbfInfo.PbfCode)
            Dim ro = _pfd.IsLocked.ToString()
            If _pbfInfo._formFormat.MatchesRegExp("sheet", True) Then
                form = New Forms.WorkSheetUserForm(_pfd, ro)
            Else
                form = New Forms.XlsUserForm(_pfd, ro)
            End If
        Catch ex As Exception
            TextLogger.Log(ex)
            form = New Forms.ErrorForm(ex, _pbfInfo)
        End Try
        Controls.Clear()
        HostForm(form)
    End Sub

    ''' <summary>Puts the form into the part and builds it.</summary>
    Public Sub HostForm(form As Forms.UserForm)
        _form = form
        _form.Dock = DockStyle.Fill
        Controls.Add(_form)
        _form.RenderUserForm()
    End Sub

    ''' <summary>Save, the outputs, the form's actions (PFA) and Close.</summary>
    Public Overrides Function MyActions() As List(Of DevExpress.XtraBars.Docking2010.Views.WindowsUI.DocumentAction)
        Dim list = MyBase.MyActions()
        Dim i = 0
        For Each a In {"Save", "Print", "Pdf", "Word", "Excel"}
            list.Insert(i, NewDocumentAction(a, "", "", 32))
            i += 1
        Next
        For Each pfa In PFAInfoList.GetPFAInfoList(_pbfInfo.PbfCode)
            list.Insert(i, NewDocumentAction("pfa_" & pfa.ActionCode, Nz(pfa.Descriptn, pfa.ActionCode), "FormAction", 32))
            i += 1
        Next
        Return list
    End Function

    ''' <summary>Saving and the actions are for form data that no action locked yet.</summary>
    Protected Overrides Function CanExcecute(cmd As String) As Boolean
        If cmd = "Save" OrElse cmd.StartsWith("pfa_") Then Return Not _pfd.IsLocked
        Return MyBase.CanExcecute(cmd)
    End Function

    Protected Overrides Sub RouteCommand(cmd As String)
        Try
            Select Case True
                Case _form Is Nothing OrElse TypeOf _form Is Forms.ErrorForm
                    MyBase.RouteCommand(cmd)
                Case cmd = "Save"
                    SaveForm()
                Case cmd = "Print" OrElse cmd = "Pdf" OrElse cmd = "Word" OrElse cmd = "Excel" OrElse cmd = "Preview"
                    _form.Output(If(cmd = "Pdf", "SaveAsPdf", cmd), _pbfInfo)
                Case cmd.StartsWith("pfa_")
                    Dim code = cmd.Substring(4)
                    Dim pfa = PFAInfoList.GetPFAInfoList(_pbfInfo.PbfCode).FirstOrDefault(Function(p) p.ActionCode = code)
                    If pfa Is Nothing Then Exit Select
                    ' an action runs on saved form data (it gets its id); the form then shows the form data as the action left it (locked)
                    If _pfd.IsNew OrElse _form.IsDirty Then SaveForm()
                    If Not _pfd.IsNew Then _form.PreparedAndRunAction(pfa, _pfd.Id) : _pfd = If(PFD.GetPFD(_pfd.Id), _pfd) : LoadForm()
                Case Else
                    MyBase.RouteCommand(cmd)
            End Select
        Catch ex As Exception
            SendMsg(ex)
        End Try
    End Sub

    ''' <summary>Checks the form's rules (the validation range), reads the form into its form data and stores it.</summary>
    Public Sub SaveForm()
        ' the bar's buttons take no focus: an editor still being typed in gives its text to the form first
        _form.ValidateChildren()
        _form.CheckBusinessRules()
        If _form.ReadUserForm2PFD(_pfd) Then
            _pfd.Save()
            _form.MarkOld()
            RefreshUCPart()
            Alert(velvatixCmdArgs.NewTextAlert("Form {0} is saved as #{1}", _pbfInfo.PbfCode, _pfd.Id))
        End If
    End Sub

    ''' <summary>Runs the URL command with the form's values (and the given ones) as its arguments.</summary>
    Public Sub PrepareAndRunCommand(url As String, dict As Dictionary(Of String, String))
        Dim dic = If(dict, New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase))
        If _form IsNot Nothing Then
            For Each kv In _form.GetFormVariables()
                If Not dic.ContainsKey(kv.Key) Then dic(kv.Key) = Convert.ToString(kv.Value)
            Next
        End If
        RunURLCommand(velvatixCmdArgs.NewArgsFromURLLink(url.DecorateWithDictionary(dic)))
    End Sub

    ''' <summary>The part's values with the form's (a Word report of the form fills its tags with them).</summary>
    Public Overrides Function GetPartDictionary() As Dictionary(Of String, String)
        Dim dic = MyBase.GetPartDictionary()
        If _form IsNot Nothing Then
            For Each kv In _form.GetFormVariables()
                dic(kv.Key) = Convert.ToString(kv.Value)
            Next
        End If
        Return dic
    End Function

    Public Overrides Sub SaveLayout()
        _form?.SaveLayout()
    End Sub
End Class

''' <summary>A dialog to set the appearance of a grid column (the conditional formatting's style) in a property grid.</summary>
Public Class ConditionsEditor
    Inherits PropertiesDialog

    Public Sub New(column As DevExpress.XtraGrid.Columns.GridColumn, owner As Form)
        MyBase.New(column.AppearanceCell, String.Format("{0}: {1}", SatResourceProxy.ResStr("Cell Format"), column.GetCaption()))
        If owner IsNot Nothing Then Me.Owner = owner
    End Sub
End Class

''' <summary>A dialog to set the cell format of a pivot field in a property grid.</summary>
Public Class frmStyleConditions
    Inherits PropertiesDialog

    Public Sub New(field As Object)
        MyBase.New(field, SatResourceProxy.ResStr("Conditional Format"))
    End Sub
End Class

''' <summary>Reads the clipboard's text (tab-separated rows, the first one the column names) into a table.</summary>
Public NotInheritable Class MyClipboard
    Private Sub New()
    End Sub

    Public Shared Function ReadClipboard() As DataTable
        Dim dt As New DataTable("Clipboard")
        If Not Clipboard.ContainsText() Then Return dt
        Dim lines = Clipboard.GetText().Split({vbCrLf, vbLf}, StringSplitOptions.RemoveEmptyEntries)
        If lines.Length = 0 Then Return dt
        For Each h In lines(0).Split(CChar(vbTab))
            dt.Columns.Add(If(dt.Columns.Contains(h) OrElse h = "", "C" & dt.Columns.Count, h))
        Next
        For Each l In lines.Skip(1)
            Dim cells = l.Split(CChar(vbTab))
            dt.Rows.Add(cells.Take(dt.Columns.Count).Cast(Of Object)().ToArray())
        Next
        Return dt
    End Function
End Class
