' velvatix.BO core: Xls2Htm, a range of a report workbook as an HTML page (the Excel gadget's view).

Imports System.Text.RegularExpressions
Imports FlexCel.Core
Imports FlexCel.XlsAdapter

Namespace BO

    ''' <summary>
    ''' Renders a named range of a report workbook as an HTML table; a HYPERLINK formula, or a cell whose text is a link
    ''' (lanletec://, http(s)://, phoebus://), becomes an anchor.
    ''' </summary>
    Partial Public Class Xls2Htm
        Private ReadOnly _xls As XlsFile
        Private ReadOnly _template As String

        Public Sub New(pXls As XlsFile, pTemplate As String)
            _xls = pXls
            _template = pTemplate
        End Sub

        ''' <summary>The range's cells as an HTML page; without a range name the active sheet's used cells.</summary>
        Public Function BuildHtmlForm(pRange As String) As String
            Dim sheet As Integer = _xls.ActiveSheet, top = 1, left = 1, bottom As Integer = _xls.RowCount, right As Integer = _xls.ColCount
            For i = 1 To _xls.NamedRangeCount
                Dim n = _xls.GetNamedRange(i)
                If String.Equals(n.Name, pRange, StringComparison.OrdinalIgnoreCase) Then
                    sheet = If(n.SheetIndex > 0, n.SheetIndex, sheet) : top = n.Top : left = n.Left : bottom = n.Bottom : right = n.Right
                End If
            Next
            Dim sb As New System.Text.StringBuilder("<html><head><meta charset=""utf-8""><title>")
            sb.Append(Net.WebUtility.HtmlEncode(If(_template, ""))).Append("</title></head><body><table border=""1"" cellspacing=""0"">")
            For r = top To bottom
                sb.Append("<tr>")
                For c = left To right
                    Dim o = _xls.GetCellValue(sheet, r, c)
                    Dim f = TryCast(o, TFormula)
                    Dim link = If(f Is Nothing, Nothing, Regex.Match(f.Text, "^=\s*HYPERLINK\(\s*""((?:[^""]|"""")*)""\s*(?:,\s*""((?:[^""]|"""")*)"")?\s*\)$", RegexOptions.IgnoreCase))
                    Dim t As String
                    If link IsNot Nothing AndAlso link.Success Then
                        Dim url = link.Groups(1).Value.Replace("""""", """")
                        t = String.Format("<a href=""{0}"">{1}</a>", Net.WebUtility.HtmlEncode(url), Net.WebUtility.HtmlEncode(If(link.Groups(2).Success, link.Groups(2).Value.Replace("""""", """"), url)))
                    Else
                        Dim v = Convert.ToString(If(f Is Nothing, o, f.Result))
                        t = Net.WebUtility.HtmlEncode(v)
                        If Regex.IsMatch(v, "^(lanletec|phoebus|https?)://", RegexOptions.IgnoreCase) Then t = String.Format("<a href=""{0}"">{0}</a>", t)
                    End If
                    sb.Append("<td>").Append(t).Append("</td>")
                Next
                sb.Append("</tr>")
            Next
            Return sb.Append("</table></body></html>").ToString()
        End Function
    End Class

End Namespace
