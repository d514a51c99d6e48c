' Routes a FlexCel workbook to one output: printer, on-screen PDF preview, saved Excel or PDF
' file, or a Word report. OutputXls picks the path from the target string. For "Report" it instead
' uses the OutputFormat letter of the template's RDInfo entry. The private helpers then write the
' file and notify the hosting UCBase, either with a new-file alert or with a command that opens
' the PDF viewer. That UCBase is found by walking up from the given control with GetParent. Every
' helper except printing needs that UCBase and returns without output when it is Nothing.
Imports FlexCel.XlsAdapter
Imports velvatix.BO
Imports velvatix.Helper
Imports FlexCel.Render
Imports FlexCel.Core
Imports CellInfo = velvatix.BO.Forms.CellInfo
Imports DevExpress.XtraLayout
Imports DevExpress.XtraEditors

Namespace Extensions
<System.Runtime.CompilerServices.Extension()> _
Public Module ExcelExtensions
    ''' <summary>
    ''' Sends the workbook to the target: "Print", "Preview", "Report", "Excel"/"ExcelF" or
    ''' "SaveAsPdf"/"Pdf" or "Word". Any other target does nothing. A Nothing workbook is ignored. Errors are
    ''' logged and shown as an alert on the UCBase that holds ctr.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()> _
    Public Sub OutputXls(ByVal _xls As XlsFile, ByVal ctr As System.Windows.Forms.Control, ByVal templatecode As String, ByVal OutputRange As String, ByVal target As String)
        If _xls Is Nothing Then Exit Sub
        ' OutputRange becomes part of the saved file name and the PDF range, so Nothing is turned
        ' into an empty string here. templatecode is passed through Nz with the workbook's short
        ' active file name as the fallback argument.
        OutputRange = Nz(OutputRange, String.Empty)
        templatecode = Nz(templatecode, ShortFileName(_xls.ActiveFileName))

        Try

#Region "Print it"
            Select Case target
                Case "Print"
                    Dim pd As New FlexCelPrintDocument
                    pd.Workbook = _xls
                    pd.Print()
                    Exit Sub
                Case "Preview"
                    Dim uc = GetParent(Of UCBase)(ctr)
                    OutputToScreen(_xls, uc, templatecode, OutputRange)

                Case "Report"
                    ' Report alone needs a control here. Preview, Excel, Pdf and Word pass
                    ' GetParent's Nothing result to helpers that then return without output.
                    If ctr Is Nothing Then Exit Sub
                    Dim uc As UCBase = ctr.GetParent(Of UCBase)()

                    Dim _rdinfo As RDInfo = Nothing
                    ' A known template with format P goes to PDF, X to Excel and W to Word. Any
                    ' other letter, or a code not in RDInfoList, falls back to the screen preview.
                    If RDInfoList.ContainsCode(templatecode, _rdinfo) Then
                        If _rdinfo.OutputFormat.Equals("P") Then
                            OutputAsPdf(_xls, uc, templatecode, OutputRange)
                        ElseIf _rdinfo.OutputFormat.Equals("X") Then
                            OutputAsExcel(_xls, uc, templatecode, OutputRange)
                        ElseIf _rdinfo.OutputFormat.Equals("W") Then
                            SaveAsWord(_xls, uc, templatecode)
                        Else
                            OutputToScreen(_xls, uc, templatecode, OutputRange)
                        End If
                    Else
                        OutputToScreen(_xls, uc, templatecode, OutputRange)
                    End If
                Case "Excel", "ExcelF"
                    Dim uc = GetParent(Of UCBase)(ctr)
                    OutputAsExcel(_xls, uc, templatecode, OutputRange)
                Case "SaveAsPdf", "Pdf"
                    Dim uc = GetParent(Of UCBase)(ctr)
                    OutputAsPdf(_xls, uc, templatecode, OutputRange)
                Case "Word"
                    SaveAsWord(_xls, GetParent(Of UCBase)(ctr), templatecode)

            End Select
#End Region

        Catch ex As Exception
            TextLogger.Log(ex)
            ' The error alert goes to the UCBase above ctr. With no such ancestor the error is
            ' only logged.
            Dim uc1 = ctr.GetParent(Of UCBase)()
            If uc1 IsNot Nothing Then
                uc1.Alert(ex.CreateVelvatixCmdArg)
            End If
        End Try

    End Sub

    Private Sub OutputAsExcel(ByVal _xls As XlsFile, ByVal part As UCBase, ByVal templatecode As String, ByVal OutputRange As String)
        If part Is Nothing Then Exit Sub
        ' The base name joins code and range with '#'. For example, templatecode INV and
        ' OutputRange A1:F20 give INV#A1:F20, and an empty range gives INV#.
        Dim fn = FlexcelRepository.GetReportFileNameWithTimeStamp(String.Format("{0}#{1}", templatecode, OutputRange), False)
        _xls.Save(fn)
        part.Alert(velvatixCmdArgs.NewFileAlert(fn))
    End Sub

    Private Sub OutputAsPdf(ByVal _xls As XlsFile, ByVal part As UCBase, ByVal templatecode As String, ByVal OutputRange As String)
        If part Is Nothing Then Exit Sub
        Dim fn = _xls.SaveAsPdf(templatecode, OutputRange)
        part.Alert(velvatixCmdArgs.NewFileAlert(fn))
    End Sub

    Private Sub OutputToScreen(ByVal _xls As XlsFile, ByVal part As UCBase, ByVal templatecode As String, ByVal OutputRange As String)
        If part Is Nothing Then Exit Sub
        ' The PDF is written to disk first. Its path is then handed to a PDFViewUC part, opened
        ' through the part's command mechanism rather than through an alert.
        Dim fn = _xls.SaveAsPdf(templatecode, OutputRange)
        part.SendCmd(New velvatixCmdArgs(Leaf(GetType(PDFViewUC).ToClassSchemaName), fn) With {.IsUCPart = True}, Nothing)
    End Sub

    Private Sub SaveAsWord(ByVal _xls As XlsFile, ByVal part As UCBase, ByVal template As String)
        If String.IsNullOrEmpty(template) Then
            Exit Sub
        End If
        If part Is Nothing Then Exit Sub

        Dim dict As Dictionary(Of String, String)

        ' Dashboard parts supply their dashboard variables as the report dictionary; every other
        ' part supplies its own part dictionary.
        If TypeOf part Is Dashboard.DDBUC Then
            dict = DirectCast(part, Dashboard.DDBUC).MyDDB.GetDashboardVariables()
        Else
            dict = part.GetPartDictionary()
        End If

        Dim fp As String = RtfReporter.CreateReport(DataSetFactory.GetFakeDataset(), template, dict)
        part.Alert(velvatixCmdArgs.NewFileAlert(fp))
    End Sub

End Module
End Namespace
