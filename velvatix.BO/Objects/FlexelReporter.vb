' velvatix.BO core: FlexelReporter, reports made from Excel templates (FlexCel's XlsFile) and the program's data.

Imports System.IO
Imports System.Text.RegularExpressions
Imports FlexCel.Core
Imports FlexCel.XlsAdapter

Namespace BO

    ''' <summary>
    ''' Fills a report template (FlexcelRepository.GetTemplateName) with data, as FlexCel reports do: a named range
    ''' "__Table__" is repeated once per record of the table of that name (of the data, else of the query definition of
    ''' that name filtered by the variables), its &lt;#Table.Column&gt; tags taking the record's values; a tag &lt;#Name&gt;
    ''' anywhere takes the value of that variable. A table that no range of the template
    ''' takes (or every table, when the template has no file) is written on a sheet of its own: its columns' names in
    ''' row 1, its rows under them, the whole named after the table (a query's rows are named after the query id).
    ''' </summary>
    Partial Public Class FlexelReporter

        Public Sub New()
        End Sub

        Private Shared ReadOnly VariableTag As New Regex("<#(\w+)>")

        ''' <summary>A formula that calls one of the program's own spreadsheet functions (the velvatix add-in, "XLB"):
        ''' its name carries the add-in prefix "_XLL." or has an implementation velvatix.BO.&lt;Name&gt;_Imp.</summary>
        Private Shared Function IsXLBFormula(pValue As Object) As Boolean
            Dim f = TryCast(pValue, TFormula)
            If f Is Nothing OrElse String.IsNullOrEmpty(f.Text) Then Return False
            If f.Text.IndexOf("_XLL.", StringComparison.OrdinalIgnoreCase) >= 0 Then Return True
            Return Regex.Matches(f.Text, "([A-Za-z_][\w\.]*)\s*\(").Cast(Of Match)().
                Any(Function(m) GetType(FlexelReporter).Assembly.GetType("velvatix.BO." & m.Groups(1).Value & "_Imp", False, True) IsNot Nothing)
        End Function

        ''' <summary>Calls the action for each cell of each sheet (sheet, row, column, value).</summary>
        Private Shared Sub ForEachCell(pXls As XlsFile, pAction As Action(Of Integer, Integer, Integer, Object))
            For s = 1 To pXls.SheetCount
                For r = 1 To pXls.GetRowCount(s)
                    For c = 1 To pXls.GetColCount(s)
                        Dim v = pXls.GetCellValue(s, r, c)
                        If v IsNot Nothing Then pAction(s, r, c, v)
                    Next
                Next
            Next
        End Sub

        Private Shared Function Hyperlink(pUrl As String, pText As String) As TFormula
            Return New TFormula(String.Format("=HYPERLINK(""{0}"",""{1}"")", pUrl.Replace("""", """"""), If(pText, String.Empty).Replace("""", """""")), pText)
        End Function

        ''' <summary>
        ''' Turns navigation tags into links: a cell whose text is a command link (lanletec://, phoebus://, http(s)://),
        ''' alone or after a caption and "|" ("West|lanletec://P1?id=WEST"), becomes a HYPERLINK showing the caption.
        ''' </summary>
        Public Shared Sub ConvertNavigationTag2Hyperlink(pXls As XlsFile)
            If pXls Is Nothing Then Return
            ForEachCell(pXls, Sub(s, r, c, v)
                                  If TypeOf v IsNot String Then Return
                                  Dim m = Regex.Match(CStr(v), "^\s*(?:([^|]*)\|)?\s*((?:lanletec|phoebus|https?)://\S+)\s*$", RegexOptions.IgnoreCase)
                                  If m.Success Then pXls.SetCellValue(s, r, c, Hyperlink(m.Groups(2).Value, If(m.Groups(1).Success AndAlso m.Groups(1).Value.Trim() <> "", m.Groups(1).Value.Trim(), m.Groups(2).Value)))
                              End Sub)
        End Sub

        ''' <summary>Replaces each formula calling the program's spreadsheet functions by its value (burns it down), so the
        ''' workbook keeps its figures where the functions are not at hand.</summary>
        Public Shared Sub ConvertXLBFormula2Value(pXls As XlsFile)
            If pXls Is Nothing Then Return
            ForEachCell(pXls, Sub(s, r, c, v)
                                  If IsXLBFormula(v) Then pXls.SetCellValue(s, r, c, CType(v, TFormula).Result)
                              End Sub)
        End Sub

        ''' <summary>Turns each formula calling the program's spreadsheet functions into a link showing its value: the
        ''' link is pPrefix with the formula as its argument ("lanletec://ANALYSERUI?formula=..."), to analyse it.</summary>
        Public Shared Sub ConvertXLBFormular2Hyperlink(pXls As XlsFile, pPrefix As String)
            If pXls Is Nothing Then Return
            ForEachCell(pXls, Sub(s, r, c, v)
                                  If IsXLBFormula(v) Then
                                      Dim f = CType(v, TFormula)
                                      pXls.SetCellValue(s, r, c, Hyperlink(pPrefix & "?formula=" & Uri.EscapeDataString(f.Text), Convert.ToString(f.Result)))
                                  End If
                              End Sub)
        End Sub

        ''' <summary>The report as a new Excel file in the report folder (one per call); its file name is returned.</summary>
        Public Shared Function CreateReport(pData As Object, pTemplate As String, pVariables As Dictionary(Of String, String)) As String
            Dim xls As XlsFile = Nothing
            CreateReportInMemory(xls, pData, pTemplate, pVariables)
            Dim fn = FlexcelRepository.GetReportFileNameWithTimeStamp(pTemplate, False)
            xls.Save(fn)
            Return fn
        End Function

        ''' <summary>The report written over the template's report file (FlexcelRepository.GetReportFileName).</summary>
        Public Shared Function CreateReportFile(pData As Object, pTemplate As String, pVariables As Dictionary(Of String, String)) As ReportFile
            Dim xls As XlsFile = Nothing
            CreateReportInMemory(xls, pData, pTemplate, pVariables)
            Dim fn = FlexcelRepository.GetReportFileName(pTemplate, False)
            xls.AllowOverwritingFiles = True
            xls.Save(fn)
            Return New ReportFile With {.FileName = fn}
        End Function

        ''' <summary>The tables of the data: a query definition extracted with the variables as its filters, a DataTable,
        ''' a master/detail set or a list of tables.</summary>
        Private Shared Function Tables(pData As Object, pVariables As Dictionary(Of String, String)) As List(Of DataTable)
            Dim res As New List(Of DataTable)
            Dim q = TryCast(pData, SQLBuilder.QD)
            If q IsNot Nothing Then
                q = q.Clone()
                q.DecorateFilters(If(pVariables, New Dictionary(Of String, String)))
                res.Add(q.Extract("", ""))
            ElseIf TypeOf pData Is DataTable Then
                res.Add(CType(pData, DataTable))
            ElseIf TypeOf pData Is MasterDetailSet Then
                res.Add(CType(pData, MasterDetailSet)._master)
                res.Add(CType(pData, MasterDetailSet)._detail)
            ElseIf TypeOf pData Is IEnumerable Then
                res.AddRange(CType(pData, IEnumerable).OfType(Of DataTable)())
            End If
            Return res
        End Function

        Private Shared Function FindName(pXls As XlsFile, pName As String) As TXlsNamedRange
            For i = 1 To pXls.NamedRangeCount
                Dim n = pXls.GetNamedRange(i)
                If String.Equals(n.Name, pName, StringComparison.OrdinalIgnoreCase) Then Return n
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' Builds the report workbook in memory from the template (see the class) with the data (a query definition, a
        ''' DataTable, a master/detail set or a list of tables) and the variables. Without a template file each variable is
        ''' also a one-cell name on the last sheet, so gadgets read it by name.
        ''' </summary>
        Public Shared Sub CreateReportInMemory(ByRef pXls As XlsFile, pData As Object, pTemplate As String, pVariables As Dictionary(Of String, String))
            Dim vars = If(pVariables, New Dictionary(Of String, String))
            Dim data = Tables(pData, vars)
            Dim fn = If(String.IsNullOrEmpty(pTemplate), String.Empty, FlexcelRepository.GetTemplateName(pTemplate))
            Dim hasTemplate = fn <> String.Empty AndAlso File.Exists(fn)
            If hasTemplate Then
                pXls = New XlsFile(fn, True)
            Else
                pXls = New XlsFile(True)
            End If
            Dim xls = pXls
            Dim placed As New List(Of DataTable)
            If hasTemplate Then
                Dim bands = Enumerable.Range(1, xls.NamedRangeCount).Select(Function(i) xls.GetNamedRange(i).Name).Where(Function(n) Regex.IsMatch(n, "^__\w+__$")).ToList()
                For Each band In bands
                    Dim t = data.FirstOrDefault(Function(x) String.Equals("__" & x.TableName & "__", band, StringComparison.OrdinalIgnoreCase))
                    If t IsNot Nothing Then
                        placed.Add(t)
                    ElseIf SQLBuilder.QD.GetQD(band.Trim("_"c)) IsNot Nothing Then
                        ' a band named after a query definition takes its rows, filtered by the variables
                        t = Tables(SQLBuilder.QD.GetQD(band.Trim("_"c)), vars)(0)
                    End If
                    FillBand(xls, FindName(xls, band), t)
                Next
            End If
            Dim sheetNames = Enumerable.Range(1, xls.SheetCount).Select(Function(s) xls.GetSheetName(s)).ToList()
            Dim first = Not hasTemplate
            For Each t In data.Where(Function(x) Not placed.Contains(x))
                Dim name = If(String.IsNullOrEmpty(t.TableName), If(String.IsNullOrEmpty(pTemplate), "Data", Path.GetFileNameWithoutExtension(pTemplate)), t.TableName)
                If hasTemplate AndAlso FindName(xls, name) IsNot Nothing Then Continue For
                If Not first Then xls.AddSheet()
                first = False
                Dim s = xls.SheetCount
                For c = 0 To t.Columns.Count - 1
                    xls.SetCellValue(s, 1, c + 1, t.Columns(c).ColumnName)
                    For r = 0 To t.Rows.Count - 1
                        If Not IsDBNull(t.Rows(r)(c)) Then xls.SetCellValue(s, r + 2, c + 1, t.Rows(r)(c))
                    Next
                Next
                xls.SetNamedRange(New TXlsNamedRange(name, s, 1, 1, t.Rows.Count + 1, Math.Max(1, t.Columns.Count)))
            Next
            ForEachCell(xls, Sub(s, r, c, v)
                                 If TypeOf v Is String AndAlso VariableTag.IsMatch(CStr(v)) Then
                                     xls.SetCellValue(s, r, c, VariableTag.Replace(CStr(v), Function(m) If(vars.ContainsKey(m.Groups(1).Value), vars(m.Groups(1).Value), String.Empty)))
                                 End If
                             End Sub)
            If Not hasTemplate AndAlso vars.Count > 0 Then
                xls.AddSheet()
                Dim row = 0
                ' a variable whose key is no name (a command's default argument has an empty key) gets no cell
                For Each kv In vars.Where(Function(v) Regex.IsMatch(v.Key, "^[A-Za-z_]\w*$"))
                    row += 1
                    xls.SetCellValue(xls.SheetCount, row, 1, kv.Value)
                    xls.SetNamedRange(New TXlsNamedRange(kv.Key, xls.SheetCount, row, 1, row, 1))
                Next
            End If
        End Sub

        ''' <summary>Repeats the band's rows once per record and puts the record's values in its &lt;#Table.Column&gt; tags;
        ''' with no records the tags are emptied.</summary>
        Private Shared Sub FillBand(pXls As XlsFile, pBand As TXlsNamedRange, pTable As DataTable)
            If pBand Is Nothing OrElse pBand.Top < 1 Then Return
            Dim keep = pXls.ActiveSheet
            pXls.ActiveSheet = If(pBand.SheetIndex > 0, pBand.SheetIndex, keep)
            Dim n = If(pTable Is Nothing, 0, pTable.Rows.Count)
            Dim height = pBand.RowCount
            Dim cols = Math.Max(pXls.ColCount, pBand.Right)
            If n > 1 Then pXls.InsertAndCopyRange(New TXlsCellRange(pBand.Top, 1, pBand.Bottom, cols), pBand.Top, 1, n - 1, TFlxInsertMode.ShiftRowDown, TRangeCopyMode.All)
            Dim tag As New Regex("<#(\w+)\.(\w+)>")
            For i = 0 To Math.Max(n, 1) - 1
                For r = pBand.Top + i * height To pBand.Top + (i + 1) * height - 1
                    For c = 1 To cols
                        Dim v = TryCast(pXls.GetCellValue(r, c), String)
                        If v Is Nothing OrElse Not tag.IsMatch(v) Then Continue For
                        Dim m = tag.Match(v)
                        If n > 0 AndAlso m.Value = v.Trim() AndAlso pTable.Columns.Contains(m.Groups(2).Value) Then
                            ' a cell holding one tag takes the value with its type (numbers stay numbers)
                            Dim o = pTable.Rows(i)(m.Groups(2).Value)
                            pXls.SetCellValue(r, c, If(IsDBNull(o), Nothing, o))
                        Else
                            pXls.SetCellValue(r, c, tag.Replace(v, Function(x) If(n > 0 AndAlso pTable.Columns.Contains(x.Groups(2).Value), Convert.ToString(pTable.Rows(i)(x.Groups(2).Value)), String.Empty)))
                        End If
                    Next
                Next
            Next
            pXls.ActiveSheet = keep
        End Sub

        ''' <summary>The variables a report needs: the &lt;#Name&gt; tags of its template file and the [Name] placeholders in the
        ''' filters of the query definitions the template and its bands are named after.</summary>
        Public Shared Function GetDesignTimeVariables(pTemplate As String) As Dictionary(Of String, String)
            Dim res As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
            Dim fn = FlexcelRepository.GetTemplateName(pTemplate)
            Dim queries As New List(Of SQLBuilder.QD) From {SQLBuilder.QD.GetQD(pTemplate)}
            If File.Exists(fn) Then
                Dim xls As New XlsFile(fn, True)
                For i = 1 To xls.NamedRangeCount
                    If Regex.IsMatch(xls.GetNamedRange(i).Name, "^__\w+__$") Then queries.Add(SQLBuilder.QD.GetQD(xls.GetNamedRange(i).Name.Trim("_"c)))
                Next
                ForEachCell(xls, Sub(s, r, c, v)
                                                       If TypeOf v Is String Then
                                                           For Each m As Match In VariableTag.Matches(CStr(v))
                                                               res(m.Groups(1).Value) = String.Empty
                                                           Next
                                                       End If
                                                   End Sub)
            End If
            For Each q In queries.Where(Function(x) x IsNot Nothing)
                For Each m As Match In Regex.Matches(String.Join(";", q.Filters), "\[(\w+)\]")
                    res(m.Groups(1).Value) = String.Empty
                Next
            Next
            Return res
        End Function

        ''' <summary>The rows of a query definition; Nothing for no query.</summary>
        Public Shared Function QD2Datatable(pQuery As SQLBuilder.QD) As DataTable
            If pQuery Is Nothing Then Return Nothing
            Return pQuery.Extract("", "")
        End Function

        ''' <summary>
        ''' The query of a lookup tag, written as the TT_XLB_EB function takes it (with or without "=TT_XLB_EB(...)"):
        ''' source "Name|{Column}...", separator, then "Column=value" filters. Name is a query definition or, when there is
        ''' none, a data-store table; the {Column} placeholders of the format are the columns read. Nothing for an empty tag.
        ''' </summary>
        Public Shared Function Tag2QD(pTag As String) As SQLBuilder.QD
            If String.IsNullOrWhiteSpace(pTag) Then Return Nothing
            Dim text = Regex.Replace(pTag.Trim(), "^=?\s*TT_XLB_EB\s*\((.*)\)\s*$", "$1", RegexOptions.IgnoreCase)
            Dim args = Regex.Matches(text, """((?:[^""]|"""")*)""|([^,;]+)").Cast(Of Match)().
                Select(Function(m) If(m.Groups(1).Success, m.Groups(1).Value.Replace("""""", """"), m.Groups(2).Value.Trim())).ToList()
            If args.Count = 0 Then Return Nothing
            Dim source = args(0).Split({"|"c}, 2)
            Dim q = SQLBuilder.QD.GetQD(source(0).Trim())
            If q Is Nothing Then
                q = New SQLBuilder.QD With {.QdId = source(0).Trim(), .Source = source(0).Trim()}
                If source.Length > 1 Then q.Columns = String.Join(",", Regex.Matches(source(1), "\{([^{}]+)\}").Cast(Of Match)().Select(Function(m) m.Groups(1).Value).Distinct())
            End If
            For Each f In args.Skip(1).Where(Function(a) Regex.IsMatch(a, "^\s*\w+\s*="))
                q.AddFilter(f)
            Next
            Return q
        End Function

        Public Shared Property _XLSX As Object
    End Class

    ''' <summary>A report file written by FlexelReporter.CreateReportFile; stands for its file name where a name is wanted.</summary>
    Public Class ReportFile
        Public Property FileName As String

        Public Overrides Function ToString() As String
            Return FileName
        End Function

        Public Shared Widening Operator CType(pFile As ReportFile) As String
            Return If(pFile Is Nothing, Nothing, pFile.FileName)
        End Operator
    End Class

End Namespace
