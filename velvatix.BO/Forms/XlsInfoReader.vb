' velvatix.BO Forms: XlsInfoReader as its callers in velvatix.UI use it; members that no job reaches yet say what they are for.
Imports System.Text.RegularExpressions
Imports FlexCel.Core
Imports FlexCel.XlsAdapter

Namespace BO.Forms

    ''' <summary>
    ''' Reads a workbook's named ranges as form parts: a single-cell name as a CellInfo (value, format, data validation, the
    ''' parameters in its comment), a table range as a TableRangeInfo (headers, rows, sample cells), the validation range as
    ''' broken rules.
    ''' </summary>
    Partial Public Class XlsInfoReader
        Private ReadOnly _xls As XlsFile

        Public Sub New()
        End Sub

        ''' <param name="pRecalc">True: the workbook is recalculated before it is read.</param>
        Public Sub New(pXls As XlsFile, Optional pRecalc As Boolean = False)
            _xls = pXls
            If pRecalc Then _xls.Recalc()
        End Sub

        Private Function FindName(pName As String) As TXlsNamedRange
            For _i = 1 To _xls.NamedRangeCount
                Dim _nr = _xls.GetNamedRange(_i)
                If String.Equals(_nr.Name, pName, StringComparison.OrdinalIgnoreCase) Then Return _nr
            Next
            Return Nothing
        End Function

        ''' <summary>The cell of a single-cell name (Nothing when the workbook has no such name).</summary>
        Public Function ReadCellInfo(pName As String) As CellInfo
            Dim _nr = FindName(pName)
            If _nr Is Nothing OrElse _nr.Top <= 0 Then Return Nothing
            Dim _info = ReadCellInfo(_nr.SheetIndex, _nr.Top, _nr.Left)
            _info.Name = _nr.Name
            _info.MappedToField = _nr.Name
            Return _info
        End Function

        ''' <summary>A cell's description: its value and shown text, formula, format and data type, validation and parameters.</summary>
        Public Function ReadCellInfo(pSheet As Integer, pRow As Integer, pCol As Integer) As CellInfo
            Dim _raw = _xls.GetCellValue(pSheet, pRow, pCol)
            Dim _f = TryCast(_raw, TFormula)
            Dim _value = If(_f Is Nothing, _raw, _f.Result)
            Dim _fmt = _xls.GetCellFormat(pSheet, pRow, pCol)
            Dim _info As New CellInfo With {.Sheet = pSheet, .Row = pRow, .Col = pCol, ._xls = _xls,
                .CellAddress = String.Format("{0}!{1}{2}", _xls.GetSheetName(pSheet), ColumnLetter(pCol), pRow),
                .Name = String.Format("{0}{1}", ColumnLetter(pCol), pRow),
                .CellValue = _value, .Text = If(_value Is Nothing, String.Empty, _xls.GetStringFromCell(pSheet, pRow, pCol)),
                .Formula = If(_f Is Nothing, String.Empty, _f.Text), .TemplateFormula = If(_f Is Nothing, String.Empty, _f.Text),
                ._tabGroup = pSheet * 1000000 + pRow * 1000 + pCol}
            _info.Format.Format = _fmt.Format
            _info.Format.WrapText = _fmt.WrapText
            _info.Format.Locked = _fmt.Locked
            _info.IsReadonly = _fmt.Locked
            If TypeOf _value Is Boolean Then _info._controlType = 1
            If TypeOf _value Is Date OrElse Regex.IsMatch(_fmt.Format, "^[^""]*(yy|dd|mmm)", RegexOptions.IgnoreCase) Then
                _info._cellDataType = CellDataType.Date
                _info.LookupCode = "Date"
                _info.Format.Format = If(String.IsNullOrEmpty(_fmt.Format), "yyyy-MM-dd", _fmt.Format.Replace("m"c, "M"c))
            ElseIf Regex.IsMatch(_fmt.Format, "^h+:mm", RegexOptions.IgnoreCase) Then
                _info._cellDataType = CellDataType.Time
                _info.LookupCode = "Time"
            ElseIf TypeOf _value Is Double OrElse TypeOf _value Is Decimal OrElse TypeOf _value Is Integer OrElse TypeOf _value Is Long Then
                _info._cellDataType = If(_fmt.Format = "0" OrElse _fmt.Format = "#,##0", CellDataType.Number, CellDataType.Float)
            End If
            ' the comment's "key=value" parameters (one a line or joined by "&")
            For Each _p In _xls.GetComment(pSheet, pRow, pCol).Split({vbCr, vbLf, "&"}, StringSplitOptions.RemoveEmptyEntries)
                Dim _i = _p.IndexOf("="c)
                If _i > 0 Then _info.Params(_p.Substring(0, _i).Trim()) = _p.Substring(_i + 1).Trim()
            Next
            If Not String.IsNullOrEmpty(_info.GetParamValue("LookupCode")) Then _info.LookupCode = _info.GetParamValue("LookupCode")
            If Not String.IsNullOrEmpty(_info.GetParamValue("ControlType")) Then _info._controlType = ControlTypeOf(_info.GetParamValue("ControlType"))
            Dim _dv = _xls.GetDataValidation(pSheet, pRow, pCol)
            If _dv IsNot Nothing Then
                _info._validationInfo = _dv
                If _dv.ValidationType = TDataValidationDataType.List Then
                    _info.ValidationList = ReadList(_xls, _dv.FirstFormula, pSheet)
                    _info.Items = _info.ValidationList.Select(Function(v) CObj(New LOOKUPInfo With {.Code = v, .Description = v})).ToArray()
                End If
            End If
            Return _info
        End Function

        ''' <summary>A CtrlType by name or number ("CheckBox", "Combo", "Label", "7"...).</summary>
        Private Shared Function ControlTypeOf(pName As String) As Integer
            Dim _names = {"None", "CheckBox", "Radio", "Progress", "Picture", "Link", "Button", "Combo", "PushButton", "Undefined", "Label"}
            Dim _i = Array.FindIndex(_names, Function(n) n.Equals(pName, StringComparison.OrdinalIgnoreCase))
            If _i >= 0 Then Return _i
            Return pName.ToInteger()
        End Function

        Private Shared Function ColumnLetter(pCol As Integer) As String
            Dim _s = String.Empty
            While pCol > 0
                _s = ChrW(AscW("A"c) + (pCol - 1) Mod 26) & _s
                pCol = (pCol - 1) \ 26
            End While
            Return _s
        End Function

        ''' <summary>The values of a list validation: a quoted list ("A,B,C"), or the cells of a range or name.</summary>
        Public Shared Function ReadList(pXls As XlsFile, pFormula As String, pSheet As Integer) As List(Of String)
            Dim _f = If(pFormula, String.Empty).Trim().TrimStart("="c)
            If _f.StartsWith("""") Then Return _f.Trim(""""c).Split(","c).Select(Function(s) s.Trim()).ToList()
            Dim _list As New List(Of String)
            If pXls Is Nothing Then Return _f.Split(","c).Select(Function(s) s.Trim()).ToList()
            Dim _sheet = pSheet
            Dim _ref = _f
            Dim _nr As TXlsNamedRange = Nothing
            For _i = 1 To pXls.NamedRangeCount
                If pXls.GetNamedRange(_i).Name.Equals(_f, StringComparison.OrdinalIgnoreCase) Then _nr = pXls.GetNamedRange(_i)
            Next
            Dim _top, _left, _bottom, _right As Integer
            If _nr IsNot Nothing Then
                _sheet = _nr.SheetIndex : _top = _nr.Top : _left = _nr.Left : _bottom = _nr.Bottom : _right = _nr.Right
            Else
                Dim _m = Regex.Match(_ref, "^(?:'?(?<sh>[^!']+)'?!)?\$?(?<c1>[A-Z]+)\$?(?<r1>\d+)(?::\$?(?<c2>[A-Z]+)\$?(?<r2>\d+))?$", RegexOptions.IgnoreCase)
                If Not _m.Success Then Return _f.Split(","c).Select(Function(s) s.Trim()).ToList()
                If _m.Groups("sh").Success Then
                    For _s = 1 To pXls.SheetCount
                        If pXls.GetSheetName(_s).Equals(_m.Groups("sh").Value, StringComparison.OrdinalIgnoreCase) Then _sheet = _s
                    Next
                End If
                _top = CInt(_m.Groups("r1").Value) : _left = ColumnIndex(_m.Groups("c1").Value)
                _bottom = If(_m.Groups("r2").Success, CInt(_m.Groups("r2").Value), _top) : _right = If(_m.Groups("c2").Success, ColumnIndex(_m.Groups("c2").Value), _left)
            End If
            For _r = _top To _bottom
                For _c = _left To _right
                    Dim _v = pXls.GetCellValue(_sheet, _r, _c)
                    If TypeOf _v Is TFormula Then _v = CType(_v, TFormula).Result
                    If _v IsNot Nothing AndAlso Convert.ToString(_v) <> String.Empty Then _list.Add(Convert.ToString(_v))
                Next
            Next
            Return _list
        End Function

        Private Shared Function ColumnIndex(pLetters As String) As Integer
            Dim _n = 0
            For Each _ch In pLetters.ToUpperInvariant()
                _n = _n * 26 + (AscW(_ch) - AscW("A"c) + 1)
            Next
            Return _n
        End Function

        ''' <summary>
        ''' The tables whose names match the pattern: the range's first row gives the column names (and each column's
        ''' sample cell is the cell under it), the rows under it up to the last one with a value are the data.
        ''' </summary>
        Public Function GetTableInfos(pNamePattern As String) As List(Of TableRangeInfo)
            Dim _list As New List(Of TableRangeInfo)
            For _i = 1 To _xls.NamedRangeCount
                Dim _nr = _xls.GetNamedRange(_i)
                If _nr.Top <= 0 OrElse Not Regex.IsMatch(_nr.Name, pNamePattern, RegexOptions.IgnoreCase) Then Continue For
                Dim _info As New TableRangeInfo With {.Name = _nr.Name, ._nameRange = _nr.Name, .SheetIdx = _nr.SheetIndex, .HeaderRow = _nr.Top, .BottomRow = _nr.Bottom}
                Dim _dt As New DataTable(_nr.Name)
                For _c = _nr.Left To _nr.Right
                    Dim _h = _xls.GetStringFromCell(_nr.SheetIndex, _nr.Top, _c).Trim()
                    If _h = String.Empty OrElse _dt.Columns.Contains(_h) Then _h = "Column" & _c
                    _dt.Columns.Add(_h, GetType(Object))
                    Dim _sample = If(_nr.Bottom > _nr.Top, ReadCellInfo(_nr.SheetIndex, _nr.Top + 1, _c), Nothing)
                    _info.Columns.Add(New ColumnInfo With {.ColumnName = _h, .ExcelColIdx = _c, .SampleCellInfo = _sample})
                Next
                Dim _last = _nr.Top
                For _r = _nr.Top + 1 To _nr.Bottom
                    For _c = _nr.Left To _nr.Right
                        If _xls.GetCellValue(_nr.SheetIndex, _r, _c) IsNot Nothing Then _last = _r
                    Next
                Next
                For _r = _nr.Top + 1 To _last
                    Dim _row = _dt.NewRow()
                    For _c = _nr.Left To _nr.Right
                        Dim _v = _xls.GetCellValue(_nr.SheetIndex, _r, _c)
                        If TypeOf _v Is TFormula Then _v = CType(_v, TFormula).Result
                        _row(_c - _nr.Left) = If(_v, DBNull.Value)
                    Next
                    _dt.Rows.Add(_row)
                Next
                _info._data = _dt
                _list.Add(_info)
            Next
            Return _list
        End Function

        ''' <summary>
        ''' The rules of the validation range: each row holds a check (a formula that gives TRUE while the rule holds), the
        ''' message and optionally the severity (Error, Warning or Information; Error when empty). A row whose check gives
        ''' FALSE is a broken rule; rows whose check is not TRUE/FALSE (headers) are skipped. No range, no rules.
        ''' </summary>
        Public Function ReadValidationRange(pRangeName As String) As List(Of BusinessRules.BrokenRule)
            Dim _list As New List(Of BusinessRules.BrokenRule)
            If String.IsNullOrEmpty(pRangeName) Then Return _list
            Dim _nr = FindName(pRangeName)
            If _nr Is Nothing OrElse _nr.Top <= 0 Then Return _list
            _xls.Recalc()
            For _r = _nr.Top To _nr.Bottom
                Dim _check = _xls.GetCellValue(_nr.SheetIndex, _r, _nr.Left)
                If TypeOf _check Is TFormula Then _check = CType(_check, TFormula).Result
                Dim _ok As Boolean
                If TypeOf _check Is Boolean Then
                    _ok = CBool(_check)
                ElseIf Not Boolean.TryParse(Convert.ToString(_check), _ok) Then
                    Continue For
                End If
                If _ok Then Continue For
                Dim _msg = If(_nr.Right > _nr.Left, _xls.GetStringFromCell(_nr.SheetIndex, _r, _nr.Left + 1), String.Empty)
                Dim _sev = If(_nr.Right > _nr.Left + 1, _xls.GetStringFromCell(_nr.SheetIndex, _r, _nr.Left + 2), String.Empty)
                Dim _severity = Csla.Validation.RuleSeverity.Error
                If Not [Enum].TryParse(_sev.Trim(), True, _severity) Then _severity = Csla.Validation.RuleSeverity.Error
                _list.Add(New BusinessRules.BrokenRule With {.GetMessage = If(_msg = String.Empty, String.Format("Rule at row {0} is broken", _r), _msg), .Severity = _severity})
            Next
            Return _list
        End Function
    End Class

End Namespace
