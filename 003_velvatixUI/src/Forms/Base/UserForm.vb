Imports velvatix.UI.Extensions
Imports DevExpress.XtraLayout
Imports velvatix.BO
Imports velvatix.BO.Forms

Namespace Forms

    ''' <summary>
    ''' Base of the generated forms (BOUserForm, XlsUserForm, WorkSheetUserForm, ErrorForm): a DataLayoutControl (FLC)
    ''' that the subclass fills in AddFormControl, an error provider, the editors it holds, and the form's layout
    ''' (saved per form code as XML). Cell, row and command handling are the subclasses' (the base says what each is for).
    ''' </summary>
    Public Class UserForm
        Inherits DevExpress.XtraEditors.XtraUserControl

        Public WithEvents FLC As New DevExpress.XtraDataLayout.DataLayoutControl With {.Dock = DockStyle.Fill, .Name = "FLC"}
        Public DxErrorProvider1 As New DevExpress.XtraEditors.DXErrorProvider.DXErrorProvider
        Protected components As System.ComponentModel.IContainer

        Friend _pbfInfo As PBFInfo
        Friend _isReadonly As Boolean
        Friend _isNew As Boolean
        Friend _isDirty As Boolean
        Friend _convertedControls As New Dictionary(Of String, CtrlType)(StringComparer.OrdinalIgnoreCase)
        Friend _myLayoutControlItems As New List(Of LayoutControlItem)
        Friend _editableAreas As New List(Of String)
        Friend _batchCommands As New List(Of velvatixCmdArgs)
        Friend _currentEditor As IpbsEditor

        Public Sub New()
            Controls.Add(FLC)
            DxErrorProvider1.ContainerControl = Nothing
        End Sub

        Public ReadOnly Property root As LayoutControlGroup
            Get
                Return FLC.Root
            End Get
        End Property

        Protected Sub InitializeComponent()
            components = New System.ComponentModel.Container
            Name = Me.GetType().Name
        End Sub

        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing Then components?.Dispose()
            MyBase.Dispose(disposing)
        End Sub

        ''' <summary>The form's code (PBF code) that names its layout and print settings.</summary>
        Public Function GetFormCode() As String
            If _pbfInfo Is Nothing Then Return Name
            Return Convert.ToString(If(_pbfInfo.PbfCode, _pbfInfo.Code))
        End Function

        ''' <summary>Builds the layout: the subclass's items, then the saved layout, then the editors' restored settings
        ''' (all read-only in a read-only form). When building fails, the form shows the error instead.</summary>
        Public Sub RenderUserForm()
            FLC.BeginUpdate()
            Try
                AddFormControl()
                RestoreLayout()
                For Each ed In GetMyEditors().Values
                    ed.SettingsAfterRestoring()
                    If _isReadonly Then ed.Editable = False ' a read-only form (locked form data) takes no edits
                Next
            Catch ex As Exception
                TextLogger.Log(ex)
                ' An error form that cannot render itself (no form info) stays empty rather than nesting another.
                If TypeOf Me Is ErrorForm Then Return
                FLC.Clear()
                Dim err As New ErrorForm(ex, _pbfInfo) With {.Dock = DockStyle.Fill}
                Controls.Clear()
                Controls.Add(err)
                err.RenderUserForm()
            Finally
                FLC.EndUpdate()
            End Try
        End Sub

        ''' <summary>Adds the form's layout items; each form adds its own.</summary>
        Protected Overridable Sub AddFormControl()
        End Sub

        ''' <summary>The editors of the form by the name of their cell or field (GetValueID), else by control name.</summary>
        Public Function GetMyEditors() As Dictionary(Of String, IpbsEditor)
            Dim d As New Dictionary(Of String, IpbsEditor)(StringComparer.OrdinalIgnoreCase)
            For Each it In _myLayoutControlItems
                Dim ed = TryCast(it.Control, IpbsEditor)
                Dim key = If(ed Is Nothing, Nothing, StrUtilities.Nz(ed.GetValueID(), it.Control.Name))
                If ed IsNot Nothing AndAlso Not d.ContainsKey(key) Then d(key) = ed
            Next
            Return d
        End Function

        ''' <summary>The values of the form for commands and templates: editor name to value.</summary>
        Public Overridable Function GetFormVariables() As Dictionary(Of String, Object)
            Dim d As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
            For Each kv In GetMyEditors()
                d(kv.Key) = kv.Value.Value
            Next
            Return d
        End Function

        ''' <summary>An editor's value was entered; the form takes it (marks itself dirty).</summary>
        Public Overridable Sub SubmitValue(pEditor As IpbsEditor)
            _isDirty = True
        End Sub

        ''' <summary>An editor got the focus.</summary>
        Public Overridable Sub EnterEditor(editor As IpbsEditor)
            _currentEditor = editor
        End Sub

        Public Overridable ReadOnly Property IsDirty As Boolean
            Get
                Return _isDirty
            End Get
        End Property

        Public Overridable Sub MarkOld()
            _isDirty = False
            _isNew = False
        End Sub

        ''' <summary>Checks the form's business rules and shows the broken ones.</summary>
        Public Overridable Sub CheckBusinessRules()
        End Sub

        ' ---- layout ----
        Private Function LayoutName() As String
            Return "Form_" & GetFormCode()
        End Function

        ''' <summary>The form's layout: the layout control's XML plus a form_controls element for the form's own settings.</summary>
        Public Overridable Function SaveLayout_Form_ToXML() As XElement
            Dim x As New XElement("form", New XAttribute("code", GetFormCode()))
            Using ms As New IO.MemoryStream
                FLC.SaveLayoutToStream(ms)
                ms.Position = 0
                x.Add(New XElement("layout", XElement.Load(ms)))
            End Using
            Dim fc As New XElement("form_controls")
            For Each kv In GetMyEditors()
                Dim s = kv.Value.SaveSettings()
                If s IsNot Nothing Then fc.Add(New XElement("editor", New XAttribute("name", kv.Key), s))
            Next
            x.Add(fc)
            Return x
        End Function

        Public Sub RestoreLayout_Form_FromXML(xml As XElement)
            If xml Is Nothing Then Return
            Dim lay = xml.Element("layout")?.Elements().FirstOrDefault()
            If lay IsNot Nothing Then
                Using ms As New IO.MemoryStream(System.Text.Encoding.UTF8.GetBytes(lay.ToString()))
                    FLC.RestoreLayoutFromStream(ms)
                End Using
            End If
            Dim eds = GetMyEditors()
            For Each e In xml.Descendants("editor")
                Dim ed As IpbsEditor = Nothing
                If eds.TryGetValue(CStr(e.@name), ed) AndAlso e.Elements().Any() Then ed.RestoreSettings(e.Elements().First())
            Next
            RestoreSpreadSheets(xml)
        End Sub

        ''' <summary>Restores the settings of the form's spreadsheet controls (the worksheet form has one).</summary>
        Protected Overridable Sub RestoreSpreadSheets(xmlLayout As XElement)
        End Sub

        ''' <summary>Keeps the layout in the layout repository under "Form_&lt;code&gt;".</summary>
        Public Sub SaveLayout()
            Call New RFMSCRepository().SaveToRepositoryWithLookup(LayoutName(), SaveLayout_Form_ToXML().ToString(), False, "Form_")
        End Sub

        Public Sub RestoreLayout()
            Dim s = New RFMSCRepository().LoadFromRepository(LayoutName(), False)
            If String.IsNullOrEmpty(s) Then Return
            Try
                RestoreLayout_Form_FromXML(XElement.Parse(s))
            Catch ex As Exception
                TextLogger.Log(ex)
            End Try
        End Sub

        ' ---- cells, rows and commands: each form handles these for its own data ----
        Friend Overridable Function ValidateCellValue(pGridInfo As TableRangeInfo, pColinfo As ColumnInfo, pRowHandle As Integer) As String
            Return String.Empty
        End Function

        ''' <summary>A grid cell was emptied: the value stays in the bound row (a form with a workbook puts its formula back).</summary>
        Friend Overridable Sub ResetCellValue(pGridInfo As TableRangeInfo, Grid As ITabularControl, e As CellChangedArgs)
            _isDirty = True
        End Sub

        ''' <summary>A grid cell was edited: the grid already wrote it into its bound row, so the form is dirty.</summary>
        Friend Overridable Sub SubmitCellValue(pGridInfo As TableRangeInfo, Grid As ITabularControl, e As CellChangedArgs)
            _isDirty = True
        End Sub

        ''' <summary>Adds a row to the grid's bound rows (a form with a workbook inserts it into the sheet too).</summary>
        Friend Overridable Sub AddRow(pGridInfo As TableRangeInfo, gv As ITabularControl)
            If _isReadonly Then Return
            Dim grid = TryCast(gv, velvatixGrid)
            If grid Is Nothing Then Return
            grid.GridView1.AddNewRow()
            _isDirty = True
        End Sub

        ''' <summary>Deletes the grid's selected rows.</summary>
        Friend Overridable Sub DeleteRow(pGridInfo As TableRangeInfo, gv As ITabularControl)
            If _isReadonly Then Return
            For Each h In gv.GetSelectedIndices().OrderByDescending(Function(x) x)
                gv.DeleteRow(h)
                _isDirty = True
            Next
        End Sub

        ''' <summary>Takes the form's values into its form data.</summary>
        Friend Overridable Function ReadUserForm2PFD(pPFD As PFD) As Boolean
            Return PFD.ReadMappingRanges2PFD(pPFD, GetFormVariables().ToDictionary(Function(kv) kv.Key, Function(kv) Convert.ToString(kv.Value), StringComparer.OrdinalIgnoreCase))
        End Function

        Friend Overridable Sub BurnDownFormulas()
        End Sub

        ''' <summary>Runs a URL command of the form through the part that hosts it, with the form's values as arguments.</summary>
        Friend Overridable Sub PrepareAndRunCommand(UrlCmd As String, Optional InitialDictionary As Dictionary(Of String, String) = Nothing)
            Dim part = Me.GetParent(Of UCBase)()
            If part Is Nothing Then Return
            Dim dic = If(InitialDictionary, New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase))
            For Each kv In GetFormVariables()
                If Not dic.ContainsKey(kv.Key) Then dic(kv.Key) = Convert.ToString(kv.Value)
            Next
            part.RunURLCommand(velvatixCmdArgs.NewArgsFromURLLink(UrlCmd.DecorateWithDictionary(dic)))
        End Sub

        ''' <summary>Printing or exporting: the template forms print their workbook; a form without one has no print layout.</summary>
        Friend Overridable Sub Output(Target As String, info As PBFInfo)
            Throw New NotImplementedException("UserForm.Output: a form without a workbook (BOUserForm) has no print layout")
        End Sub

        ''' <summary>Runs a form action: its command with its arguments decorated by the form's values, then marks the form data.</summary>
        Friend Overridable Sub PreparedAndRunAction(pAction As PFAInfo, pDataFormId As Integer)
            Dim m = Me.GetParent(Of UCBase)()
            If m Is Nothing Then Return
            If pAction.NeedConfirmation AndAlso MsgBox.Confirm(pAction.Confirmation) <> DialogResult.OK Then Return
            m.RunURLCommand(pAction.MyCommand, pAction.MyArgs.DecorateWithDictionary(GetFormVariables(), False, ""))
            pAction.MarkingPFD(pDataFormId)
        End Sub
    End Class

End Namespace
