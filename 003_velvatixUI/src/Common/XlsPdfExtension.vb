Imports System.IO
Imports System.Runtime.CompilerServices
Imports System.Text

''' <summary>Saves a workbook's sheet (or a named range of it) as a PDF file of its cell texts, one table row per line.</summary>
Public Module XlsPdfExtension

    ''' <summary>Writes the PDF into the user folder's Reports as "&lt;name&gt;_&lt;timestamp&gt;.pdf" and returns its path.</summary>
    <Extension()>
    Public Function SaveAsPdf(xls As FlexCel.XlsAdapter.XlsFile, name As String, Optional range As String = "") As String
        ' Each entry becomes one line of PDF text, built from one row of cells.
        Dim lines As New List(Of String)
        ' By default the whole used area of the active sheet is printed. When RowCount is 0, no
        ' lines are added, but the PDF still gets one empty page.
        Dim top = 1, left = 1, bottom = xls.RowCount, right = xls.ColCount
        If Not String.IsNullOrEmpty(range) Then
            For i = 1 To xls.NamedRangeCount
                Dim nr = xls.GetNamedRange(i)
                ' The name is matched case-insensitively and the first match wins. If no name
                ' matches, the whole-sheet bounds from above stay in force.
                If String.Equals(nr.Name, range, StringComparison.OrdinalIgnoreCase) Then
                    top = nr.Top : left = nr.Left : bottom = nr.Bottom : right = nr.Right
                    Exit For
                End If
            Next
        End If
        For r = top To bottom
            Dim cells As New List(Of String)
            For c = left To right
                Dim v = xls.GetCellValue(r, c)
                cells.Add(Convert.ToString(If(TypeOf v Is FlexCel.Core.TFormula, CType(v, FlexCel.Core.TFormula).Result, v)))
            Next
            ' The cells are joined with two spaces, and trailing empties are trimmed. For example,
            ' "A", "" and "B" give "A    B", while "A", "", "" give just "A".
            lines.Add(String.Join("  ", cells).TrimEnd())
        Next
        Dim file = Path.Combine(velvatix.BO.FlexcelRepository.GetReportFolder(), String.Format("{0}_{1:yyyyMMddHHmmss}.pdf", If(String.IsNullOrEmpty(name), "report", Path.GetFileNameWithoutExtension(name)), Date.Now))
        WriteTextPdf(file, lines)
        Return file
    End Function

    ''' <summary>A plain PDF (Courier, A4, 60 lines a page) of the given lines.</summary>
    Friend Sub WriteTextPdf(file As String, lines As IList(Of String))
        ' Lines are split into pages of 60, rounding up, with at least one page. For example, 125
        ' lines need Ceiling(2.08) = 3 pages.
        Dim pages = Math.Max(1, CInt(Math.Ceiling(lines.Count / 60.0)))
        Dim objs As New List(Of String)
        ' 1 catalog, 2 pages, 3 font, then per page: page object and content stream
        objs.Add("<< /Type /Catalog /Pages 2 0 R >>")
        ' Page p is object 4+2p and its content stream is object 5+2p. With 3 pages the kids are
        ' "4 0 R 6 0 R 8 0 R".
        Dim kids = String.Join(" ", Enumerable.Range(0, pages).Select(Function(p) String.Format("{0} 0 R", 4 + p * 2)))
        objs.Add(String.Format("<< /Type /Pages /Kids [{0}] /Count {1} >>", kids, pages))
        objs.Add("<< /Type /Font /Subtype /Type1 /BaseFont /Courier >>")
        For p = 0 To pages - 1
            objs.Add(String.Format("<< /Type /Page /Parent 2 0 R /MediaBox [0 0 595 842] /Resources << /Font << /F1 3 0 R >> >> /Contents {0} 0 R >>", 5 + p * 2))
            ' The text uses a 9 pt font with 11 pt leading and starts 36 pt in from the left and
            ' top of the 842 pt A4 page. Sixty lines take 660 pt, so the last one sits near y 146.
            Dim sb As New StringBuilder("BT /F1 9 Tf 11 TL 36 806 Td" & vbLf)
            For Each l In lines.Skip(p * 60).Take(60)
                ' Backslashes are escaped first so the backslashes added for parentheses are not
                ' doubled. T* moves down one leading after each line.
                sb.Append("(").Append(l.Replace("\", "\\").Replace("(", "\(").Replace(")", "\)")).Append(") Tj T*").Append(vbLf)
            Next
            sb.Append("ET")
            Dim content = sb.ToString()
            ' /Length must be the stream's byte count in the same code page 1252 used when the
            ' file is written.
            objs.Add(String.Format("<< /Length {0} >>" & vbLf & "stream" & vbLf & "{1}" & vbLf & "endstream", Encoding.GetEncoding(1252).GetByteCount(content), content))
        Next
        Dim enc = Encoding.GetEncoding(1252)
        Using fs As New FileStream(file, FileMode.Create)
            Dim offsets As New List(Of Long)
            Dim write = Sub(s As String)
                            Dim b = enc.GetBytes(s)
                            fs.Write(b, 0, b.Length)
                        End Sub
            write("%PDF-1.4" & vbLf)
            For i = 0 To objs.Count - 1
                ' Each object's byte offset is recorded before it is written, because the xref
                ' table lists them in object order.
                offsets.Add(fs.Position)
                write(String.Format("{0} 0 obj" & vbLf & "{1}" & vbLf & "endobj" & vbLf, i + 1, objs(i)))
            Next
            Dim xref = fs.Position
            ' Entry 0 is the head of the free list. Every xref entry is 19 characters plus LF,
            ' which keeps each one at 20 bytes.
            write(String.Format("xref" & vbLf & "0 {0}" & vbLf & "0000000000 65535 f " & vbLf, objs.Count + 1))
            For Each o In offsets
                write(o.ToString("0000000000") & " 00000 n " & vbLf)
            Next
            ' /Size counts the objects plus entry 0. startxref points back to the xref offset
            ' taken before the table was written.
            write(String.Format("trailer" & vbLf & "<< /Size {0} /Root 1 0 R >>" & vbLf & "startxref" & vbLf & "{1}" & vbLf & "%%EOF", objs.Count + 1, xref))
        End Using
    End Sub
End Module
