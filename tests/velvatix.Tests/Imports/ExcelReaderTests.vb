Imports System.IO
Imports FlexCel.Core
Imports FlexCel.XlsAdapter
Imports velvatix.BO

Namespace ImportParts

    ''' <summary>ExcelReader on the named ranges a report or form workbook holds.</summary>
    Public Class ExcelReaderTests

        <Fact>
        Public Sub ReadToDataTable_ReadsTheNamedRangeOrHeaderAndDetailAndTheCellsByName()
            Dim _xls As New XlsFile(True)
            For Each _row In {({"Code", "Qty"}), ({"a", "1"}), ({"", ""}), ({"b", "2"})}.Select(Function(r, i) Tuple.Create(r, i + 1))
                _xls.SetCellValue(_row.Item2, 1, _row.Item1(0)) : _xls.SetCellValue(_row.Item2, 2, _row.Item1(1))
            Next
            _xls.SetCellValue(6, 1, "Lines")
            _xls.SetNamedRange(New TXlsNamedRange("Q12", 1, 1, 1, 4, 2))
            _xls.SetNamedRange(New TXlsNamedRange("Title", 1, 6, 1, 6, 1))
            Dim _rd As New ExcelReader(_xls)
            Dim _dt = CType(_rd.ReadToDataTable(New Dictionary(Of String, String) From {{"range", "q12"}}), DataTable)
            Assert.Equal({"Code", "Qty"}, _dt.Columns.Cast(Of DataColumn).Select(Function(c) c.ColumnName).ToArray())
            Assert.Equal({"a", "b"}, _dt.Rows.Cast(Of DataRow).Select(Function(r) CStr(r("Code"))).ToArray())
            Dim _set = CType(_rd.ReadToDataTable(New Dictionary(Of String, String) From {{"header", "Q12"}, {"detail", "Q12"}}), MasterDetailSet)
            Assert.Equal(2, _set._detail.Rows.Count)
            Assert.Null(_rd.ReadToDataTable(New Dictionary(Of String, String) From {{"range", "none"}}))
            Assert.Equal({"Title"}, _rd.GetNameInfos_FormControl().Select(Function(n) CStr(n.Code)).ToArray())
            Assert.Equal("Lines", _rd.ReadToDictionary(True)("title"))
            Assert.Equal("Lines", _rd.ReadToDictionary_LowerCaseNameRange(New List(Of String) From {"Title", "Missing"}).Single().Value)
        End Sub

    End Class

End Namespace
