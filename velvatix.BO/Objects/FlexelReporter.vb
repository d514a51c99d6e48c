' velvatix.BO core: FlexelReporter as its callers in velvatix.UI use it; members that no job reaches yet say what they are for.

Namespace BO

    Partial Public Class FlexelReporter

        Public Sub New()
        End Sub

        Public Shared Function ConvertNavigationTag2Hyperlink(ParamArray args As Object()) As Object
            Throw New NotImplementedException("FlexelReporter.ConvertNavigationTag2Hyperlink: convert navigation tag2 hyperlink")
        End Function

        Public Shared Function ConvertXLBFormula2Value(ParamArray args As Object()) As Object
            Throw New NotImplementedException("FlexelReporter.ConvertXLBFormula2Value: convert xlbformula2 value")
        End Function

        Public Shared Function ConvertXLBFormular2Hyperlink(ParamArray args As Object()) As Object
            Throw New NotImplementedException("FlexelReporter.ConvertXLBFormular2Hyperlink: convert xlbformular2 hyperlink")
        End Function

        Public Shared Function CreateReport(ParamArray args As Object()) As Object
            Throw New NotImplementedException("FlexelReporter.CreateReport: create report")
        End Function

        Public Shared Function CreateReportFile(ParamArray args As Object()) As Object
            Throw New NotImplementedException("FlexelReporter.CreateReportFile: create report file")
        End Function

        ''' <summary>
        ''' Builds the report workbook in memory: each table of the data (a query definition extracted with the variables
        ''' as its filters, a DataTable or a list of them) on its own sheet, headers in row 1, the range named after the
        ''' table (the query id) so gadgets read it by name; each variable as a one-cell name on the last sheet.
        ''' </summary>
        Public Shared Sub CreateReportInMemory(ByRef pXls As Object, pData As Object, pTemplate As String, pVariables As Dictionary(Of String, String))
            Dim tables As New List(Of DataTable)
            Dim q = TryCast(pData, SQLBuilder.QD)
            If q IsNot Nothing Then
                q = q.Clone()
                q.DecorateFilters(If(pVariables, New Dictionary(Of String, String)))
                tables.Add(q.Extract("", ""))
            ElseIf TypeOf pData Is DataTable Then
                tables.Add(CType(pData, DataTable))
            ElseIf TypeOf pData Is IEnumerable Then
                tables.AddRange(CType(pData, IEnumerable).OfType(Of DataTable)())
            End If
            ' FlexCel (the XlsFile stand-in) is not referenced by velvatix.BO: the workbook is made and filled late-bound.
            pXls = Activator.CreateInstance(Type.GetType("FlexCel.XlsAdapter.XlsFile, FlexCel", True), New Object() {True})
            pXls.NewFile(tables.Count + 1)
            For i = 0 To tables.Count - 1
                Dim t = tables(i)
                For c = 0 To t.Columns.Count - 1
                    pXls.SetCellValue(i + 1, 1, c + 1, t.Columns(c).ColumnName)
                    For r = 0 To t.Rows.Count - 1
                        If Not IsDBNull(t.Rows(r)(c)) Then pXls.SetCellValue(i + 1, r + 2, c + 1, t.Rows(r)(c))
                    Next
                Next
                Dim name = If(String.IsNullOrEmpty(t.TableName), If(pTemplate, "Data"), t.TableName)
                pXls.SetNamedRange(NamedRange(name, i + 1, 1, 1, t.Rows.Count + 1, Math.Max(1, t.Columns.Count)))
            Next
            Dim row = 0
            For Each kv In If(pVariables, New Dictionary(Of String, String))
                row += 1
                pXls.SetCellValue(tables.Count + 1, row, 1, kv.Value)
                pXls.SetNamedRange(NamedRange(kv.Key, tables.Count + 1, row, 1, row, 1))
            Next
        End Sub

        Private Shared Function NamedRange(ParamArray pArgs As Object()) As Object
            Return Activator.CreateInstance(Type.GetType("FlexCel.Core.TXlsNamedRange, FlexCel", True), pArgs)
        End Function

        ''' <summary>The variables a report needs: the [Name] placeholders in the filters of the query definition the template is named after.</summary>
        Public Shared Function GetDesignTimeVariables(pTemplate As String) As Dictionary(Of String, String)
            Dim res As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
            Dim q = SQLBuilder.QD.GetQD(pTemplate)
            If q Is Nothing Then Return res
            For Each m As System.Text.RegularExpressions.Match In System.Text.RegularExpressions.Regex.Matches(String.Join(";", q.Filters), "\[(\w+)\]")
                res(m.Groups(1).Value) = String.Empty
            Next
            Return res
        End Function

        Public Shared Function QD2Datatable(ParamArray args As Object()) As Object
            Throw New NotImplementedException("FlexelReporter.QD2Datatable: qd2 datatable")
        End Function

        Public Shared Function Tag2QD(ParamArray args As Object()) As Object
            Throw New NotImplementedException("FlexelReporter.Tag2QD: tag2 qd")
        End Function

        Public Shared Property _XLSX As Object
    End Class

End Namespace
