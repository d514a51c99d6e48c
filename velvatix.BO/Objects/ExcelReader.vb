' velvatix.BO core: ExcelReader as its callers in velvatix.UI use it; members that no job reaches yet say what they are for.
Imports FlexCel.Core
Imports FlexCel.XlsAdapter
Imports System.Text.RegularExpressions

Namespace BO

    ''' <summary>
    ''' Reads a workbook (a file name or an open XlsFile) through its defined names. A mapping range is a column named
    ''' "MAP.&lt;Field&gt;" or "MAP.&lt;DataGroup&gt;.&lt;Field&gt;": its first cell is the caption, the cells below are the field's values, one per row.
    ''' </summary>
    Partial Public Class ExcelReader
        Private _xls As XlsFile

        Public Sub New()
        End Sub

        Public Sub New(pSource As Object)
            _xls = If(TypeOf pSource Is XlsFile, CType(pSource, XlsFile), New XlsFile(CStr(pSource)))
        End Sub

        ''' <summary>The mapping ranges: (data group, field, range).</summary>
        Private Function MapRanges() As List(Of Tuple(Of String, String, TXlsNamedRange))
            Dim _lst As New List(Of Tuple(Of String, String, TXlsNamedRange))
            For _i = 1 To _xls.NamedRangeCount
                Dim _nr = _xls.GetNamedRange(_i)
                Dim _parts = _nr.Name.Split("."c)
                If _parts.Length < 2 OrElse Not _parts(0).Equals("MAP", StringComparison.OrdinalIgnoreCase) Then Continue For
                _lst.Add(Tuple.Create(If(_parts.Length > 2, _parts(1), String.Empty), _parts(_parts.Length - 1), _nr))
            Next
            Return _lst
        End Function

        ''' <summary>The data groups of the mapping ranges ("" for fields without a group), in workbook order.</summary>
        Public ReadOnly Property GetMapDataGroup As List(Of SimpleInfo)
            Get
                Return MapRanges().Select(Function(m) m.Item1).Distinct(StringComparer.OrdinalIgnoreCase).Select(Function(g) CType(New MapDataGroup With {.Code = g}, SimpleInfo)).ToList()
            End Get
        End Property

        ''' <summary>A data group as a selector lists it (its name is its code).</summary>
        Private Class MapDataGroup
            Inherits SimpleInfo
            Implements velvatix.Helper.IInfo

            Private ReadOnly Property InfoCode As String Implements velvatix.Helper.IInfo.Code
                Get
                    Return Convert.ToString(Code)
                End Get
            End Property

            Private ReadOnly Property InfoDescription As String Implements velvatix.Helper.IInfo.Description
                Get
                    Return Convert.ToString(Code)
                End Get
            End Property
        End Class

        ''' <summary>The mapped field names of a data group ("" takes the fields without group, or all when there are none).</summary>
        Public Function GetMapFields(pDataGroup As String) As List(Of String)
            Return GroupRanges(pDataGroup).Select(Function(m) m.Item2).ToList()
        End Function

        Private Function GroupRanges(pDataGroup As String) As List(Of Tuple(Of String, String, TXlsNamedRange))
            Dim _all = MapRanges()
            Dim _g = _all.Where(Function(m) String.Equals(m.Item1, If(pDataGroup, String.Empty), StringComparison.OrdinalIgnoreCase)).ToList()
            Return If(_g.Count = 0 AndAlso String.IsNullOrEmpty(pDataGroup), _all, _g)
        End Function

        ''' <summary>One column per mapped field of the data group, one row per cell of the ranges below their caption; rows with no value are left out.</summary>
        Public Function ReadMappingRanges(pDataGroup As String) As DataTable
            Dim _dt As New DataTable(If(String.IsNullOrEmpty(pDataGroup), "MAP", pDataGroup))
            Dim _maps = GroupRanges(pDataGroup)
            For Each _m In _maps
                If Not _dt.Columns.Contains(_m.Item2) Then _dt.Columns.Add(_m.Item2, GetType(Object))
            Next
            Dim _rows = If(_maps.Count = 0, 0, _maps.Max(Function(m) m.Item3.RowCount))
            For _r = 1 To _rows - 1
                Dim _row = _dt.NewRow()
                Dim _any = False
                For Each _m In _maps
                    If _r >= _m.Item3.RowCount Then Continue For
                    Dim _v = CellValue(_m.Item3.SheetIndex, _m.Item3.Top + _r, _m.Item3.Left)
                    If _v IsNot Nothing Then _row(_m.Item2) = _v : _any = True
                Next
                If _any Then _dt.Rows.Add(_row)
            Next
            Return _dt
        End Function

        ''' <summary>A named range read as a table: its first row gives the column names.</summary>
        Public Function ReadExcelRange(pNameRange As String) As DataTable
            Dim _dt As New DataTable(pNameRange)
            For _i = 1 To _xls.NamedRangeCount
                Dim _nr = _xls.GetNamedRange(_i)
                If Not _nr.Name.Equals(pNameRange, StringComparison.OrdinalIgnoreCase) Then Continue For
                For _c = _nr.Left To _nr.Right
                    _dt.Columns.Add(Convert.ToString(If(CellValue(_nr.SheetIndex, _nr.Top, _c), "Column" & _c)), GetType(Object))
                Next
                For _r = _nr.Top + 1 To _nr.Bottom
                    Dim _vals = Enumerable.Range(_nr.Left, _nr.ColCount).Select(Function(c) If(CellValue(_nr.SheetIndex, _r, c), DBNull.Value)).ToArray()
                    If _vals.Any(Function(v) v IsNot DBNull.Value) Then _dt.Rows.Add(_vals)
                Next
                Exit For
            Next
            Return _dt
        End Function

        ''' <summary>A cell's value (a formula gives its result); Nothing for an empty cell.</summary>
        Private Function CellValue(pSheet As Integer, pRow As Integer, pCol As Integer) As Object
            Dim _v = _xls.GetCellValue(pSheet, pRow, pCol)
            If _readHtmlText AndAlso _v IsNot Nothing Then
                ' the shown text comes from the workbook behind the stand-in (late bound: BO does not reference ClosedXML)
                Dim _wb As Object = CallByName(_xls, "XLWorkbook", CallType.Get)
                _v = _wb.Worksheet(pSheet).Cell(pRow, pCol).GetFormattedString()
            End If
            If TypeOf _v Is TFormula Then _v = CType(_v, TFormula).Result
            If _v Is Nothing OrElse String.IsNullOrEmpty(Convert.ToString(_v)) Then Return Nothing
            Return _v
        End Function

        ''' <summary>Every defined name of the workbook (Code = the name), in workbook order.</summary>
        Public ReadOnly Property GetNameInfos As List(Of SimpleInfo)
            Get
                Return Enumerable.Range(1, _xls.NamedRangeCount).Select(Function(i) New SimpleInfo With {.Code = _xls.GetNamedRange(i).Name}).ToList()
            End Get
        End Property

        ''' <summary>The names of the form's single-cell controls: one-cell names other than mapping ranges, grids ("t_",
        ''' "grid_"), trees ("tree_") and Excel's own names (print area, filters).</summary>
        Public Function GetNameInfos_FormControl() As List(Of SimpleInfo)
            Dim _lst As New List(Of SimpleInfo)
            For _i = 1 To _xls.NamedRangeCount
                Dim _nr = _xls.GetNamedRange(_i)
                If _nr.Top <= 0 OrElse _nr.RowCount <> 1 OrElse _nr.ColCount <> 1 Then Continue For
                If Regex.IsMatch(_nr.Name, "^(MAP\.|t_|grid_|tree_|_xlnm\.|Print_)", RegexOptions.IgnoreCase) Then Continue For
                _lst.Add(New SimpleInfo With {.Code = _nr.Name})
            Next
            Return _lst
        End Function

        ''' <summary>
        ''' The data a command names in its arguments: "range" gives that named range as a table (first row = column
        ''' names); "header" with "detail" give a MasterDetailSet of both ranges. Nothing when the arguments name no range.
        ''' </summary>
        Public Function ReadToDataTable(pArgs As Dictionary(Of String, String)) As Object
            If pArgs Is Nothing Then Return Nothing
            Dim _args As New Dictionary(Of String, String)(pArgs, StringComparer.OrdinalIgnoreCase)
            If _burnDownFormula Then _xls.Recalc()
            If _args.ContainsKey("header") AndAlso _args.ContainsKey("detail") Then
                Return New MasterDetailSet With {._master = ReadNamedTable(_args("header")), ._detail = ReadNamedTable(_args("detail"))}
            End If
            If _args.ContainsKey("range") Then Return ReadNamedTable(_args("range"))
            Return Nothing
        End Function

        ''' <summary>A named range as a table, or Nothing when the workbook has no such name.</summary>
        Private Function ReadNamedTable(pName As String) As DataTable
            If FindName(pName) Is Nothing Then Return Nothing
            Return ReadExcelRange(pName)
        End Function

        Private Function FindName(pName As String) As TXlsNamedRange
            For _i = 1 To _xls.NamedRangeCount
                Dim _nr = _xls.GetNamedRange(_i)
                If _nr.Name.Equals(pName, StringComparison.OrdinalIgnoreCase) Then Return _nr
            Next
            Return Nothing
        End Function

        ''' <summary>The form's variables: each single-cell name with its value (with pSingleCellOnly False, a larger range gives
        ''' its first cell).</summary>
        Public Function ReadToDictionary(pSingleCellOnly As Boolean) As Dictionary(Of String, Object)
            Dim _dic As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
            For _i = 1 To _xls.NamedRangeCount
                Dim _nr = _xls.GetNamedRange(_i)
                If _nr.Top <= 0 OrElse (pSingleCellOnly AndAlso (_nr.RowCount <> 1 OrElse _nr.ColCount <> 1)) Then Continue For
                If Not _dic.ContainsKey(_nr.Name) Then _dic(_nr.Name) = FirstCell(_nr)
            Next
            Return _dic
        End Function

        ''' <summary>The values of the given names (the first cell of each), keyed as asked; names the workbook lacks are left out.</summary>
        Public Function ReadToDictionary(pNames As List(Of String)) As Dictionary(Of String, Object)
            Dim _dic As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
            For Each _name In pNames
                Dim _nr = FindName(_name)
                If _nr IsNot Nothing AndAlso _nr.Top > 0 Then _dic(_name) = FirstCell(_nr)
            Next
            Return _dic
        End Function

        ''' <summary>As ReadToDictionary, with the names as keys in lower case.</summary>
        Public Function ReadToDictionary_LowerCaseNameRange(pNames As List(Of String)) As Dictionary(Of String, Object)
            Return ReadToDictionary(pNames).ToDictionary(Function(p) p.Key.ToLowerInvariant(), Function(p) p.Value)
        End Function

        Private Function FirstCell(pRange As TXlsNamedRange) As Object
            Return If(CellValue(pRange.SheetIndex, pRange.Top, pRange.Left), String.Empty)
        End Function

        ''' <summary>True (the default): the workbook is recalculated before a table is read, so formulas give current
        ''' results; False reads the results as they stand (a report just built).</summary>
        Public Property _burnDownFormula As Boolean = True

        ''' <summary>True: cells are read as the text they show (number formats applied), as an HTML view shows them.</summary>
        Public Property _readHtmlText As Boolean
    End Class

End Namespace
