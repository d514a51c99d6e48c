' velvatix.BO core: ExcelReader as its callers in velvatix.UI use it; members that no job reaches yet say what they are for.
Imports FlexCel.Core
Imports FlexCel.XlsAdapter

Namespace BO

    ''' <summary>
    ''' Reads a workbook (a file name or an open XlsFile) through its defined names. A mapping range is a column named
    ''' "MAP.&lt;Field&gt;" or "MAP.&lt;DataGroup&gt;.&lt;Field&gt;": its cells are the field's values, one per row.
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
                Return MapRanges().Select(Function(m) m.Item1).Distinct(StringComparer.OrdinalIgnoreCase).Select(Function(g) New SimpleInfo With {.Code = g}).ToList()
            End Get
        End Property

        ''' <summary>The mapped field names of a data group ("" takes the fields without group, or all when there are none).</summary>
        Public Function GetMapFields(pDataGroup As String) As List(Of String)
            Return GroupRanges(pDataGroup).Select(Function(m) m.Item2).ToList()
        End Function

        Private Function GroupRanges(pDataGroup As String) As List(Of Tuple(Of String, String, TXlsNamedRange))
            Dim _all = MapRanges()
            Dim _g = _all.Where(Function(m) String.Equals(m.Item1, If(pDataGroup, String.Empty), StringComparison.OrdinalIgnoreCase)).ToList()
            Return If(_g.Count = 0 AndAlso String.IsNullOrEmpty(pDataGroup), _all, _g)
        End Function

        ''' <summary>One column per mapped field of the data group, one row per cell of the ranges; rows with no value are left out.</summary>
        Public Function ReadMappingRanges(pDataGroup As String) As DataTable
            Dim _dt As New DataTable(If(String.IsNullOrEmpty(pDataGroup), "MAP", pDataGroup))
            Dim _maps = GroupRanges(pDataGroup)
            For Each _m In _maps
                If Not _dt.Columns.Contains(_m.Item2) Then _dt.Columns.Add(_m.Item2, GetType(Object))
            Next
            Dim _rows = If(_maps.Count = 0, 0, _maps.Max(Function(m) m.Item3.RowCount))
            For _r = 0 To _rows - 1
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
            If TypeOf _v Is TFormula Then _v = CType(_v, TFormula).Result
            If _v Is Nothing OrElse String.IsNullOrEmpty(Convert.ToString(_v)) Then Return Nothing
            Return _v
        End Function

        Public Property GetNameInfos As List(Of Object)

        Public Function GetNameInfos_FormControl(ParamArray args As Object()) As Object
            Throw New NotImplementedException("ExcelReader.GetNameInfos_FormControl: get name infos form control")
        End Function

        Public Function ReadToDataTable(ParamArray args As Object()) As Object
            Throw New NotImplementedException("ExcelReader.ReadToDataTable: read to data table")
        End Function

        Public Function ReadToDictionary(ParamArray args As Object()) As Object
            Throw New NotImplementedException("ExcelReader.ReadToDictionary: read to dictionary")
        End Function

        Public Function ReadToDictionary_LowerCaseNameRange(ParamArray args As Object()) As Object
            Throw New NotImplementedException("ExcelReader.ReadToDictionary_LowerCaseNameRange: read to dictionary lower case name range")
        End Function

        Public Property _burnDownFormula As Object

        Public Property _readHtmlText As Object
    End Class

End Namespace
