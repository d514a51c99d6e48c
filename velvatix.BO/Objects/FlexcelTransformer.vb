' velvatix.BO core: FlexcelTransformer, data turned into a command's table through its template.

Namespace BO

    ''' <summary>Runs data through a transformation template: the report is built in memory (FlexelReporter) and read back
    ''' as a table, from its mapping ranges (MAP.&lt;Field&gt;) or else from the command's name range.</summary>
    Partial Public Class FlexcelTransformer

        Public Sub New()
        End Sub

        ''' <summary>The table the template makes of the source tables with the parameters (UCBase.RunTemplateBaseCommand: the
        ''' rows a command such as SQL, insertupdate or mail then runs on).</summary>
        Public Shared Function Transform(pSource As List(Of DataTable), pTemplate As String, pNameRange As String, pParams As Dictionary(Of String, String)) As DataTable
            Dim xls As FlexCel.XlsAdapter.XlsFile = Nothing
            FlexelReporter.CreateReportInMemory(xls, pSource, pTemplate, pParams)
            Dim rda As New ExcelReader(xls)
            If rda.GetMapFields("").Count > 0 Then Return rda.ReadMappingRanges("")
            Dim nameRange = Convert.ToString(pNameRange)
            If nameRange <> String.Empty AndAlso rda.GetNameInfos.Any(Function(n) String.Equals(n.Code, nameRange, StringComparison.OrdinalIgnoreCase)) Then Return rda.ReadExcelRange(nameRange)
            ExceptionThower.BusinessRuleStop(SatResourceProxy.ResStr("Template {0} has neither map ranges nor the name range '{1}' to read the data back"), pTemplate, nameRange)
            Return Nothing
        End Function
    End Class

End Namespace
