' velvatix.BO core: Xls2Htm, a range of a report workbook as an HTML page (the Excel gadget's view).

Namespace BO

    ''' <summary>
    ''' Renders a named range of a report workbook (FlexCel XlsFile, used late-bound: velvatix.BO does not reference it)
    ''' as an HTML table; a cell whose text is a link (lanletec://, http(s)://, phoebus://) becomes an anchor.
    ''' </summary>
    Partial Public Class Xls2Htm
        Private ReadOnly _xls As Object
        Private ReadOnly _template As String

        Public Sub New(pXls As Object, pTemplate As String)
            _xls = pXls
            _template = pTemplate
        End Sub

        ''' <summary>The range's cells as an HTML page; without a range name the active sheet's used cells.</summary>
        Public Function BuildHtmlForm(pRange As String) As String
            Dim sheet As Integer = _xls.ActiveSheet, top = 1, left = 1, bottom As Integer = _xls.RowCount, right As Integer = _xls.ColCount
            For i = 1 To CInt(_xls.NamedRangeCount)
                Dim n = _xls.GetNamedRange(i)
                If String.Equals(CStr(n.Name), pRange, StringComparison.OrdinalIgnoreCase) Then
                    sheet = n.SheetIndex : top = n.Top : left = n.Left : bottom = n.Bottom : right = n.Right
                End If
            Next
            Dim sb As New System.Text.StringBuilder("<html><head><meta charset=""utf-8""><title>")
            sb.Append(Net.WebUtility.HtmlEncode(If(_template, ""))).Append("</title></head><body><table border=""1"" cellspacing=""0"">")
            For r = top To bottom
                sb.Append("<tr>")
                For c = left To right
                    Dim v = Convert.ToString(_xls.GetCellValue(sheet, r, c))
                    Dim t = Net.WebUtility.HtmlEncode(v)
                    If System.Text.RegularExpressions.Regex.IsMatch(v, "^(lanletec|phoebus|https?)://", System.Text.RegularExpressions.RegexOptions.IgnoreCase) Then t = String.Format("<a href=""{0}"">{0}</a>", t)
                    sb.Append("<td>").Append(t).Append("</td>")
                Next
                sb.Append("</tr>")
            Next
            Return sb.Append("</table></body></html>").ToString()
        End Function
    End Class

End Namespace
