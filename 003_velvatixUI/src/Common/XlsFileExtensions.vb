Imports System.IO
Imports System.Runtime.CompilerServices
Imports FlexCel.Core
Imports FlexCel.XlsAdapter

''' <summary>What the forms and gadgets read from and do to a workbook: named ranges, cells, rows, its serialized form.</summary>
Public Module XlsFileExtensions

    ''' <summary>The workbook's named ranges.</summary>
    <Extension()>
    Public Function GetNameRanges(xls As XlsFile) As List(Of TXlsNamedRange)
        Dim list As New List(Of TXlsNamedRange)
        For i = 1 To xls.NamedRangeCount
            list.Add(xls.GetNamedRange(i))
        Next
        Return list
    End Function

    ''' <summary>The values of the single-cell named ranges, by name (the workbook's variables).</summary>
    <Extension()>
    Public Function GetSingleNameRange2Dic(xls As XlsFile) As Dictionary(Of String, String)
        Dim dic As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        For Each nr In xls.GetNameRanges()
            If nr.Top = nr.Bottom AndAlso nr.Left = nr.Right AndAlso nr.Top > 0 Then
                Dim sheet = If(nr.SheetIndex > 0, nr.SheetIndex, xls.ActiveSheet)
                dic(nr.Name) = xls.ReadCell(sheet, nr.Left, nr.Top)
            End If
        Next
        Return dic
    End Function

    ''' <summary>The text of a cell (sheet, column, row); a formula gives its result.</summary>
    <Extension()>
    Public Function ReadCell(xls As XlsFile, sheet As Integer, col As Integer, row As Integer) As String
        Dim v = xls.GetCellValue(sheet, row, col)
        If TypeOf v Is TFormula Then v = CType(v, TFormula).Result
        Return Convert.ToString(v)
    End Function

    ''' <summary>Drops the add-in prefix from the workbook's formulas ("_XLL.PHOEBUSXL.FUNCTIONS.F(" becomes "F(").</summary>
    <Extension()>
    Public Sub RemoveLanletecXLPrefixInFunctions(xls As XlsFile)
        Dim keep = xls.ActiveSheet
        For s = 1 To xls.SheetCount
            xls.ActiveSheet = s
            For r = 1 To xls.RowCount
                For c = 1 To xls.ColCount
                    Dim f = TryCast(xls.GetCellValue(r, c), TFormula)
                    If f IsNot Nothing AndAlso f.Text IsNot Nothing AndAlso f.Text.IndexOf("_XLL.", StringComparison.OrdinalIgnoreCase) >= 0 Then
                        xls.SetCellValue(r, c, New TFormula(System.Text.RegularExpressions.Regex.Replace(f.Text, "_XLL\.(\w+\.)*", "", System.Text.RegularExpressions.RegexOptions.IgnoreCase)))
                    End If
                Next
            Next
        Next
        xls.ActiveSheet = keep
    End Sub

    ''' <summary>The workbook as base64 text of its xlsx bytes (kept in the form data).</summary>
    <Extension()>
    Public Function SerializeXls(xls As XlsFile) As String
        Dim ms As New MemoryStream
        xls.Save(ms)
        ' not disposed: the workbook behind the stand-in reads its parts again from the stream it last saved to
        Return Convert.ToBase64String(ms.ToArray())
    End Function

    ''' <summary>
    ''' Inserts a row after row (1-based) of the active sheet with the sample row's formats and formulas (its plain values
    ''' are left out); a named range that ended on row grows by the new row.
    ''' </summary>
    <Extension()>
    Public Sub InsertRows(xls As XlsFile, row As Integer, sampleRow As Integer)
        Dim ended = xls.GetNameRanges().Where(Function(n) n.Bottom = row AndAlso n.Top <= row AndAlso n.SheetIndex = xls.ActiveSheet).ToList()
        Dim cols = Math.Max(1, xls.ColCount)
        If sampleRow > row Then sampleRow += 1
        xls.InsertAndCopyRange(New TXlsCellRange(sampleRow, 1, sampleRow, cols), row + 1, 1, 1, TFlxInsertMode.ShiftRowDown, TRangeCopyMode.Formulas)
        For c = 1 To cols
            If Not TypeOf xls.GetCellValue(row + 1, c) Is TFormula Then xls.SetCellValue(row + 1, c, Nothing)
        Next
        For Each n In ended
            xls.ResizeNamedRange(n.Name, New TXlsCellRange(n.Top, n.Left, row + 1, n.Right))
        Next
    End Sub

    <Extension()>
    Public Sub DeleteRows(xls As XlsFile, row As Integer)
        xls.DeleteRange(New TXlsCellRange(row, 1, row, Math.Max(1, xls.ColCount)), TFlxInsertMode.ShiftRowDown)
    End Sub

    ''' <summary>Writes the active sheet as an HTML table into the temporary folder and returns the file.</summary>
    <Extension()>
    Public Function SaveAsHtml(xls As XlsFile, name As String) As String
        Dim sb As New System.Text.StringBuilder("<html><body><table border=""1"">")
        For r = 1 To xls.RowCount
            sb.Append("<tr>")
            For c = 1 To xls.ColCount
                sb.Append("<td>").Append(Net.WebUtility.HtmlEncode(xls.ReadCell(xls.ActiveSheet, c, r))).Append("</td>")
            Next
            sb.Append("</tr>")
        Next
        sb.Append("</table></body></html>")
        Dim file = Path.Combine(Path.GetTempPath(), String.Format("{0}_{1:yyyyMMddHHmmss}.htm", If(String.IsNullOrEmpty(name), "report", Path.GetFileNameWithoutExtension(name)), Date.Now))
        IO.File.WriteAllText(file, sb.ToString())
        Return file
    End Function

    ''' <summary>The cell's description for the form (value, format, validity) as the workbook reader gives it.</summary>
    <Extension()>
    Public Function ReadCellInfo(xls As XlsFile, sheet As Integer, row As Integer, col As Integer) As velvatix.BO.Forms.CellInfo
        Return CType(New velvatix.BO.Forms.XlsInfoReader(xls).ReadCellInfo(sheet, row, col), velvatix.BO.Forms.CellInfo)
    End Function

    ''' <summary>The business rules the validation range of the workbook reports.</summary>
    <Extension()>
    Public Function ReadValidationRange(xls As XlsFile, rangeName As String) As List(Of velvatix.BO.BusinessRules.BrokenRule)
        Dim reader As New velvatix.BO.Forms.XlsInfoReader(xls)
        Return CType(reader.ReadValidationRange(rangeName), List(Of velvatix.BO.BusinessRules.BrokenRule))
    End Function

    ''' <summary>The data of the command's "range" named range as a table (first row the column names).</summary>
    <Extension()>
    Public Function ReadDataFromExcel(args As velvatixCmdArgs, xls As XlsFile) As DataTable
        Dim rangeName = args.GetValueByKey("range", String.Empty)
        Dim nr = xls.GetNameRanges().FirstOrDefault(Function(n) String.Equals(n.Name, rangeName, StringComparison.OrdinalIgnoreCase))
        If nr Is Nothing Then Return Nothing
        Dim sheet = If(nr.SheetIndex > 0, nr.SheetIndex, xls.ActiveSheet)
        Dim dt As New DataTable(rangeName)
        For c = nr.Left To nr.Right
            Dim h = xls.ReadCell(sheet, c, nr.Top)
            dt.Columns.Add(If(String.IsNullOrEmpty(h) OrElse dt.Columns.Contains(h), "C" & c, h))
        Next
        For r = nr.Top + 1 To nr.Bottom
            Dim rr = r
            dt.Rows.Add(Enumerable.Range(nr.Left, nr.Right - nr.Left + 1).Select(Function(c) CObj(xls.ReadCell(sheet, c, rr))).ToArray())
        Next
        Return dt
    End Function
End Module
