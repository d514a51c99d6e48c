Imports System.IO
Imports DevExpress.XtraSpreadsheet
Imports DevExpress.Spreadsheet
Imports FlexCel.XlsAdapter
Imports velvatix.BO
Imports velvatix.Helper
Imports velvatix.UI.Extensions


Namespace Forms


#Region "Spread Sheet User Form"
Public Class WorkSheetUserForm

    Private _xls As FlexCel.XlsAdapter.XlsFile = Nothing

    ''' <summary>
    ''' The DevExpress control the user actually edits; declared WithEvents so the Handles clauses
    ''' below are wired to this one instance for the life of the form.
    ''' </summary>
    Private WithEvents _workSheet As New DevExpress.XtraSpreadsheet.SpreadsheetControl

    ''' <summary>
    ''' Returns the cached workbook and opens the form's report template only when nothing is cached
    ''' or Reload is True, so a workbook set by a constructor or by SpreadToXls is returned as is; a
    ''' reload depends on _pbfInfo already being set.
    ''' </summary>
    Public Overloads Function GetXLS(Optional ByVal Reload As Boolean = False) As FlexCel.XlsAdapter.XlsFile
        If _xls Is Nothing OrElse Reload Then
            Dim tmplFile As String = BO.FlexcelRepository.CreateTemplateIfNotExists(_pbfInfo.ReportTemplate)

            _xls = New FlexCel.XlsAdapter.XlsFile(True)
            _xls.Open(tmplFile)
        End If
        Return _xls
    End Function

    ''' <summary>
    ''' Builds a new FlexCel workbook from what the control currently shows by saving the control
    ''' into memory and reopening the bytes, which is how user edits reach the FlexCel-based
    ''' validation, save, command, output and action paths; the _XLSX flag picks OpenXml when true
    ''' and legacy Xls otherwise.
    ''' </summary>
    Private Function SpreadToXls() As FlexCel.XlsAdapter.XlsFile
        Dim retXls As New FlexCel.XlsAdapter.XlsFile(True)

        Using stream As New System.IO.MemoryStream
            If BO.FlexelReporter._XLSX Then
                _workSheet.SaveDocument(stream, DevExpress.Spreadsheet.DocumentFormat.OpenXml)
            Else
                _workSheet.SaveDocument(stream, DevExpress.Spreadsheet.DocumentFormat.Xls)

            End If
            stream.Flush()
            ' Saving leaves the stream positioned at its end, so it is rewound or Open would find
            ' nothing to read.
            stream.Position = 0
            ' The workbook is opened inside the Using block, before the memory stream is disposed.
            retXls.Open(stream)

        End Using

        Return retXls

    End Function

    ''' <summary>
    ''' Creates the form from a workbook and form info supplied directly; the custom functions are
    ''' registered on the control's document before any workbook is loaded into it, so formulas that
    ''' use them can evaluate.
    ''' </summary>
    Sub New(ByVal pXls As FlexCel.XlsAdapter.XlsFile, ByVal FormInfo As velvatix.BO.PBFInfo, ByVal ReadOnlyMode As String)
        ' This call is required by the designer.
        InitializeComponent()

        'Register supported functions
        velvatix.UI.Spread.RegisterUDF.RegisterFunction(Me._workSheet.Document)

        ' Lets the layout customization form show a property grid.
        Me.FLC.OptionsCustomizationForm.ShowPropertyGrid = True

        _xls = pXls
        _pbfInfo = FormInfo
        _isReadonly = ReadOnlyMode

        ' Marking the form new makes IsDirty report true even before any cell is edited.
        _isNew = True
    End Sub

    'A PFD from inbox type: could be from Menu or from Triggered Event. 
    Sub New(ByVal pFormData As velvatix.BO.PFD, ByVal ReadOnlyMode As String)
        ' This call is required by the designer.
        InitializeComponent()

        'Register supported functions
        velvatix.UI.Spread.RegisterUDF.RegisterFunction(Me._workSheet.Document)

        ' Takes the workbook and form info from the stored form data; the second constructor sets
        ' neither a new flag of its own nor the property grid option, and copies IsNew from the
        ' data instead.
        _xls = pFormData.GetXls()
        _pbfInfo = pFormData.GetPbfInfo()
        _isReadonly = ReadOnlyMode

        ' BurnDownFormulas is called only for locked form data, and only after the workbook and
        ' info fields have been assigned.
        If pFormData.IsLocked() Then
            BurnDownFormulas()
        End If

        _isNew = pFormData.IsNew
    End Sub

    ''' <summary>
    ''' Reads from GetXLS, that is the cached workbook, which only reflects on-screen edits after a
    ''' path that reassigns _xls from SpreadToXls, such as PrepareCommand or ReadUserForm2PFD.
    ''' </summary>
    Public Overrides Function GetFormVariables() As Dictionary(Of String, Object)
        Dim eReader As New velvatix.BO.ExcelReader(Me.GetXLS)

        Return eReader.ReadToDictionary(True)

    End Function

    ''' <summary>
    ''' Loads the cached workbook into the control and places the control in the layout; for a form
    ''' code ABC the item is named wsh_ABC and the control ctr_ABC, and the item caption is hidden.
    ''' </summary>
    Protected Overrides Sub AddFormControl()
        _workSheet.LoadXls(_xls)
        Dim layoutItem As New velvatixSpreadSheetLayoutItem
        layoutItem.Name = "wsh_" & GetFormCode()
        _workSheet.Name = "ctr_" & GetFormCode()
        layoutItem.Control = _workSheet
        layoutItem.TextVisible = False
        FLC.AddItem(layoutItem)
    End Sub

#Region "Spread Sheet Events"
    Private Sub _workSheet_CausesValidationChanged(sender As Object, e As System.EventArgs) Handles _workSheet.CausesValidationChanged

    End Sub

    ''' <summary>
    ''' Runs after each document load: the XLL prefix extension is applied to the loaded sheet, and
    ''' the shared popup-menu handler is attached.
    ''' </summary>
    Private Sub _workSheet_DocumentLoaded(sender As Object, e As System.EventArgs) Handles _workSheet.DocumentLoaded
        _workSheet.Remove_XLL_Prefix()
        AddHandler _workSheet.PopupMenuShowing, New PopupMenuShowingEventHandler(AddressOf velvatix.UI.Extensions.SpreadSheetExtensions.WorkSheet_PopupMenuShowing)

    End Sub

    ''' <summary>
    ''' Only links without a target range are taken over here; links that point into the workbook
    ''' keep the control's default navigation. Setting Handled stops that default for the rest, then
    ''' http and https addresses go to the process launcher and any other text is treated as a
    ''' command URL.
    ''' </summary>
    Private Sub _Spread_HyperlinkClick(sender As Object, e As DevExpress.XtraSpreadsheet.HyperlinkClickEventArgs) Handles _workSheet.HyperlinkClick
        If (e.TargetRange Is Nothing) Then
            e.Handled = True
            If e.TargetUri.StartsWith("http://", StringComparison.OrdinalIgnoreCase) OrElse e.TargetUri.StartsWith("https://", StringComparison.OrdinalIgnoreCase) Then
                Process_Launcher.Process_Start(e.TargetUri)


            Else
                PrepareAndRunCommand(e.TargetUri)


            End If

        End If
    End Sub

    Private Sub UpdateAndRecalculateXls(Optional ByVal ForceUpdate As Boolean = False)

    End Sub


    ''' <summary>
    ''' True once any cell value has changed or while the form is new; nothing in this class resets
    ''' the dirty flag.
    ''' </summary>
    Public Overrides ReadOnly Property IsDirty As Boolean
        Get
            Return Me._isDirty OrElse Me._isNew
        End Get
    End Property

    ''' <summary>
    ''' Passes the text of the comment on the cell under the mouse to DataSelect, so a cell comment
    ''' serves as that cell's data-selection instruction; F5 below does the same for the active
    ''' cell.
    ''' </summary>
    Private Sub _workSheet_MouseDoubleClick(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles _workSheet.MouseDoubleClick
        With Me._workSheet
            Dim pt As PointF = New PointF(e.X, e.Y)
            Dim clickedCell As Cell = .GetCellFromPoint(pt)
            Dim comment As String = clickedCell.GetCellComment()

            clickedCell.DataSelect(comment)


        End With
    End Sub

    Private Sub _workSheet_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles _workSheet.KeyDown
        If e.KeyCode = Keys.F5 Then
            With Me._workSheet
                Dim comment As String
                Dim clickedCell As Cell = .ActiveCell
                comment = clickedCell.GetCellComment()
                clickedCell.DataSelect(comment)
            End With
        End If

    End Sub

    ''' <summary>
    ''' Cancels editing of any cell whose Locked flag is set, checked per cell when editing begins.
    ''' </summary>
    Private Sub _Spread_CellBeginEdit(sender As Object, e As SpreadsheetCellCancelEventArgs) Handles _workSheet.CellBeginEdit
        Dim scell = e.Cell

        If scell.Protection.Locked Then
            e.Cancel = True

        End If

    End Sub

    Private Sub _workSheet_CellValueChanged(sender As Object, e As SpreadsheetCellEventArgs) Handles _workSheet.CellValueChanged
        Me._isDirty = True

    End Sub

    Private Sub _workSheet_DocumentClosing(sender As Object, e As EventArgs) Handles _workSheet.Disposed
        RemoveHandler Me._workSheet.PopupMenuShowing, New PopupMenuShowingEventHandler(AddressOf velvatix.UI.Extensions.SpreadSheetExtensions.WorkSheet_PopupMenuShowing)

    End Sub

    ''' <summary>
    ''' Validates the edited sheet: without form info it does nothing, otherwise it reads the
    ''' configured validation range from a fresh snapshot and splits the broken rules by severity
    ''' into error and warning messages.
    ''' </summary>
    Public Overrides Sub CheckBusinessRules()
        Dim brokenrules As List(Of BO.BusinessRules.BrokenRule)

        Dim rules As String()
        Dim warnings As String()
        Dim xls As FlexCel.XlsAdapter.XlsFile
        If (_pbfInfo Is Nothing) Then
            Exit Sub

        End If

        xls = Me.SpreadToXls


        brokenrules = xls.ReadValidationRange(_pbfInfo.ValidationRange)
        rules = brokenrules.Where(Function(row) row.Severity = Csla.Validation.RuleSeverity.Error).
            Select(Function(row) row.GetMessage).ToArray()
        warnings = brokenrules.Where(Function(row) row.Severity = Csla.Validation.RuleSeverity.Warning).
            Select(Function(row) row.GetMessage).ToArray()

        ' Errors are joined one per line, for example two messages A and B become A, a line break,
        ' then B, and handed to BusinessRuleStop; the warning branch is reached only if that call
        ' returns.
        If rules.Count > 0 Then
            Dim msg As String = String.Join(Environment.NewLine, rules)

            ExceptionThower.BusinessRuleStop(msg)
        End If

        ' Warnings go to the nearest parent UCBase when one exists, otherwise to an error message
        ' box.
        If warnings.Count > 0 Then
            Dim msg As String = String.Join(Environment.NewLine, warnings)

            Dim msgCtrl As UCBase
            msgCtrl = Me.GetParent(Of UCBase)()
            If msgCtrl IsNot Nothing Then
                msgCtrl.SendMsg(msg)
            Else
                MsgBox.ShowError(msg)

            End If
        Else

        End If

    End Sub

#End Region

#Region "Save Form Data2PFD "
    ''' <summary>
    ''' Saves the form into the data record: the data format is copied from the registered form info
    ''' for the record's PbfCode, _xls is replaced by a snapshot of the edited sheet so later GetXLS
    ''' calls see the same data, the serialized workbook is stored, and single-cell named ranges are
    ''' mapped onto the record, whose result is returned.
    ''' </summary>
    Friend Overrides Function ReadUserForm2PFD(ByVal pPFD As velvatix.BO.PFD) As Boolean
        pPFD._dataFormat = BO.PBFInfoList.GetPBFInfo(pPFD.PbfCode)._formFormat ' the data fell likes the form
        _xls = Me.SpreadToXls()
        pPFD.Data = _xls.SerializeXls

        Return BO.PFD.ReadMappingRanges2PFD(pPFD, _xls.GetSingleNameRange2Dic())
    End Function

#End Region


    ''' <summary>
    ''' Fills placeholders in a command URL: InitialDictionary is applied first, and only when boxed
    ''' variables remain is the sheet snapshotted and the rest filled from GetFormVariables; a URL
    ''' with no variables is returned after the first pass.
    ''' </summary>
    Private Function PrepareCommand(ByVal UrlCmd As String,
                               Optional ByVal InitialDictionary As Dictionary(Of String, String) = Nothing) As String
        Dim retCmd As String = UrlCmd.DecorateWithDictionary(InitialDictionary)

        Dim vars As List(Of String) = retCmd.GetBoxedVariables

        If vars.Count > 0 Then
            ' Must run before GetXLS and GetFormVariables, which both read the cached _xls, so
            ' values come from the edited sheet rather than the workbook as loaded.
            _xls = Me.SpreadToXls() 'the variables come from the edited sheet
            Dim eReader As New velvatix.BO.ExcelReader(Me.GetXLS)

            Dim dic As Dictionary(Of String, Object) = eReader.ReadToDictionary_LowerCaseNameRange(vars)
            retCmd = retCmd.DecorateWithDictionary(Me.GetFormVariables)
        End If

        Return retCmd
    End Function

    ''' <summary>
    ''' Substitutes variables, parses the result into command arguments and, when they carry
    ''' confirmation text, stops unless the user answers OK.
    ''' </summary>
    Friend Overrides Sub PrepareAndRunCommand(ByVal UrlCmd As String, _
                                              Optional ByVal InitialDictionary As Dictionary(Of String, String) = Nothing)

        Try
            Dim rUrlCmd As String = PrepareCommand(UrlCmd, InitialDictionary)

            Dim oArgs As velvatix.Helper.velvatixCmdArgs = velvatix.Helper.velvatixCmdArgs.NewArgsFromURLLink(rUrlCmd)
            If Not String.IsNullOrWhiteSpace(oArgs.GetConfirmationText) Then
                If MsgBox.Confirm(oArgs.GetConfirmationText) <> Windows.Forms.DialogResult.OK Then

                    Exit Sub
                End If
            End If


            If (UrlCmd.MatchesRegExp("^phoebus\:\/\/", True)) Then
                Dim _msgHandler As UCBase = Me.GetParent(Of UCBase)()

                If _msgHandler IsNot Nothing Then
                    _msgHandler.SendCmd(oArgs, Nothing)

                End If
            Else
                Process_Launcher.Process_Start(rUrlCmd)

            End If

        Catch ex As Exception
            Helper.TextLogger.Log(ex)
            Helper.TextLogger.Flush()
        End Try


    End Sub

    ''' <summary>
    ''' Dispatches on the output target name: Print and Preview print the control, Report, SaveAsPdf
    ''' and Word go through a FlexCel snapshot, and Excel or ExcelF save the control itself; any
    ''' other target does nothing.
    ''' </summary>
    Friend Overrides Sub Output(ByVal Target As String, info As velvatix.BO.PBFInfo)
        Select Case Target
            Case "Print", "Preview"
                Me._workSheet.PrintControl(Me.GetFormCode)
            Case "Report", "SaveAsPdf", "Word"
                Dim xls As FlexCel.XlsAdapter.XlsFile = Me.SpreadToXls() 'the edited sheet, not the workbook it was loaded from
                xls.OutputXls(Me, info.PbfCode, info.FormRange, Target)
            Case "Excel", "ExcelF"
                ' The file base name joins code and range with #, for example PbfCode P1 and
                ' FormRange R1 give P1#R1 before the timestamp is added; the parent is alerted
                ' with the file, or the file is opened when there is no parent.
                Dim retName As String = velvatix.BO.FlexcelRepository.GetReportFileNameWithTimeStamp(String.Format("{0}#{1}", info.PbfCode, info.FormRange), False)
                Me._workSheet.SaveDocument(retName)
                Dim pParent As velvatix.UI.UCBase = Me.GetParent(Of UCBase)()
                If pParent IsNot Nothing Then
                    pParent.Alert(velvatix.Helper.velvatixCmdArgs.NewFileAlert(retName))
                Else
                    Process_Launcher.Process_Start(retName)
                End If

        End Select

    End Sub

    ''' <summary>
    ''' Runs a form action against a snapshot of the edited sheet; in debug mode with form info, an
    ''' OpenXml copy of the control is also saved and opened for inspection.
    ''' </summary>
    Friend Overrides Sub PreparedAndRunAction(pAction As velvatix.BO.PFAInfo, pDataFormId As Integer)
        Dim xls As FlexCel.XlsAdapter.XlsFile = Me.SpreadToXls()
        Dim _Msg_ParentUC As UCBase

        If velvatix.Helper.Context.velvatixContext.DebugMode AndAlso _pbfInfo IsNot Nothing Then

            Dim retName As String = velvatix.BO.FlexcelRepository.GetReportFileNameWithTimeStamp(String.Format("{0}_{1}", pAction.PbfCode, pAction.Code), False)
            Me._workSheet.SaveDocument(retName, DevExpress.Spreadsheet.DocumentFormat.OpenXml)

            Process_Launcher.Process_Start(retName)
        End If
        ' Recalculates the snapshot so formula results reflect the user's edits before named
        ' ranges and data are read from it.
        xls.Recalc(True)
        _Msg_ParentUC = Me.GetParent(Of UCBase)()
        ' Nothing runs without a parent UCBase. Action arguments are filled from the single-cell
        ' named ranges, split into a parameter dictionary, and that dictionary selects the data
        ' table passed with the command.
        If _Msg_ParentUC IsNot Nothing Then

            Dim tmpArg As String = pAction.MyArgs.DecorateWithDictionary(xls.GetSingleNameRange2Dic())
            Dim nameParaDic As Dictionary(Of String, String) = tmpArg.SplitToParaDic


            Dim eReader As New velvatix.BO.ExcelReader(xls)
            Dim ddt As Object = eReader.ReadToDataTable(nameParaDic)


            ' Commands matching these names get the action, form code, data id and confirmation
            ' appended as query parameters, joined with & when arguments already exist, for
            ' example a=1 becomes a=1&pfaction=...; this branch asks no confirmation and does not
            ' call MarkingPFD.
            If pAction.MyCommand.MatchesRegExp("Import|TransferIn|POI|PRHI|SOI|RQHI|JI|MI|ADHI|WOI|UserForm|PBSFORM", True) Then
                If Not String.IsNullOrEmpty(tmpArg) Then tmpArg += "&"

                tmpArg += String.Format("pfaction={0}&pbformcode={1}&pfdataid={2}&pfconfirmation={3}",
                                            pAction.ActionCode, pAction.PbfCode, pDataFormId, pAction.Confirmation)


                _Msg_ParentUC.RunURLCommand(pAction.MyCommand(),
                                            tmpArg,
                                            String.Empty,
                                            ddt)


            ElseIf pAction.NeedConfirmation Then
                ' Cancelling the confirmation leaves before the command runs, so the record is not
                ' marked either.
                If MsgBox.Confirm(pAction.Confirmation) <> Windows.Forms.DialogResult.OK Then
                    Exit Sub
                End If
                _Msg_ParentUC.RunURLCommand(pAction.MyCommand(),
                                            tmpArg,
                                            String.Empty,
                                            ddt)

                pAction.MarkingPFD(pDataFormId)

            Else
                _Msg_ParentUC.RunURLCommand(pAction.MyCommand(),
                                            tmpArg,
                                            String.Empty,
                                            ddt)
                pAction.MarkingPFD(pDataFormId)

            End If


        End If
    End Sub

#Region "Layout saving and opening"
    ''' <summary>
    ''' Adds the spreadsheet view settings to the base layout XML, creating the form_controls and
    ''' SpreadSheetControl elements only when absent; SetElementValue replaces existing children, so
    ''' repeated saves do not duplicate them, and CInt of True gives -1 as in the sample.
    ''' </summary>
    Public Overrides Function SaveLayout_Form_ToXML() As System.Xml.Linq.XElement

        ' Extracted xml should look like this: 
        '     <form_controls>
        '    <SpreadSheetControl>
        '        <_VerticalScrollbarVisibility>3</_VerticalScrollbarVisibility>
        '        <_HorizontalScrollbarVisibility>3</_HorizontalScrollbarVisibility>
        '        <_TabSelectorVisibility>1</_TabSelectorVisibility>
        '        <ShowColumnHeaders>-1</ShowColumnHeaders>
        '        <ShowRowHeaders>-1</ShowRowHeaders>
        '        <BorderStyle>4</BorderStyle>
        '    </SpreadSheetControl>
        '     </form_controls>

        ' Main save logic
        Dim formElement As XElement = MyBase.SaveLayout_Form_ToXML()

        ' Extract layout info
        Dim formControlsElement As XElement = formElement.Descendants("form_controls").FirstOrDefault()
        If (formControlsElement Is Nothing) Then
            formControlsElement = New XElement("form_controls")
            formControlsElement.Add("")
            formElement.Add(formControlsElement)
        End If

        ' Save the settings
        Dim spreadSheetControlElement As XElement = formControlsElement.Descendants("SpreadSheetControl").FirstOrDefault()
        If (spreadSheetControlElement Is Nothing) Then
            spreadSheetControlElement = New XElement("SpreadSheetControl")
            spreadSheetControlElement.Add("")
            formControlsElement.Add(spreadSheetControlElement)
        End If

        spreadSheetControlElement.SetElementValue("_VerticalScrollbarVisibility", CInt(_workSheet.Options.VerticalScrollbar.Visibility))
        spreadSheetControlElement.SetElementValue("_HorizontalScrollbarVisibility", CInt(_workSheet.Options.HorizontalScrollbar.Visibility))
        spreadSheetControlElement.SetElementValue("_TabSelectorVisibility", CInt(_workSheet.Options.TabSelector.Visibility))
        spreadSheetControlElement.SetElementValue("ShowColumnHeaders", CInt(_workSheet.Options.View.ShowColumnHeaders))
        spreadSheetControlElement.SetElementValue("ShowRowHeaders", CInt(_workSheet.Options.View.ShowRowHeaders))
        spreadSheetControlElement.SetElementValue("BorderStyle", CInt(_workSheet.BorderStyle))

        Return formElement

    End Function

    ''' <summary>
    ''' Reads back the element names written by SaveLayout_Form_ToXML; the Value of each Descendants
    ''' query is the first match's text or Nothing when absent, with the fallback passed to Nz being
    ''' 0 for visibilities and border style and True for the header flags.
    ''' </summary>
    Protected Overrides Sub RestoreSpreadSheets(xmlLayout As XElement)
        Dim spreadSheetControlElement As XElement = xmlLayout.Descendants("SpreadSheetControl").FirstOrDefault()

        If spreadSheetControlElement IsNot Nothing Then
            _workSheet.Options.VerticalScrollbar.Visibility = spreadSheetControlElement.Descendants("_VerticalScrollbarVisibility").Value.Nz(0)
            _workSheet.Options.HorizontalScrollbar.Visibility = spreadSheetControlElement.Descendants("_HorizontalScrollbarVisibility").Value.Nz(0)
            _workSheet.Options.TabSelector.Visibility = spreadSheetControlElement.Descendants("_TabSelectorVisibility").Value.Nz(0)

            _workSheet.Options.View.ShowColumnHeaders = spreadSheetControlElement.Descendants("ShowColumnHeaders").Value.Nz(True)
            _workSheet.Options.View.ShowRowHeaders = spreadSheetControlElement.Descendants("ShowRowHeaders").Value.Nz(True)

            _workSheet.BorderStyle = spreadSheetControlElement.Descendants("BorderStyle").Value.Nz(0).ToInteger()
        End If

    End Sub

#End Region
End Class

#End Region

''' <summary>
''' Plain data holder with public fields for a row handle, a field name and a value.
''' </summary>
Class CellChangedArgs
    Public RowHandle As Integer
    Public FieldName As String
    Public Value As Object
End Class

End Namespace
