' Stand-in for FlexCel's XlsFile cell details the template forms read (data validation, comment, format, shown text), through ClosedXML.
Imports ClosedXML.Excel
Imports FlexCel.Core

Namespace FlexCel.Core

    ''' <summary>What a cell's data validation allows.</summary>
    Public Enum TDataValidationDataType
        AnyValue
        WholeNumber
        [Decimal]
        List
        [Date]
        Time
        TextLength
        Custom
    End Enum

    Public Enum TDataValidationConditionType
        Between
        NotBetween
        EqualTo
        NotEqualTo
        GreaterThan
        LessThan
        GreaterOrEqualThan
        LessOrEqualThan
    End Enum

    ''' <summary>A cell's data validation: kind, condition, its bounds (or the list), the error title and text.</summary>
    Public Class TDataValidationInfo
        Public Property ValidationType As TDataValidationDataType
        Public Property Condition As TDataValidationConditionType
        Public Property FirstFormula As String = String.Empty
        Public Property SecondFormula As String = String.Empty
        Public Property ErrorTitle As String = String.Empty
        Public Property ErrorMessage As String = String.Empty
        Public Property ShowErrorBox As Boolean
        Public Property IgnoreEmptyCells As Boolean = True
    End Class

    ''' <summary>How a cell shows: number format text, wrapped, locked on a protected sheet.</summary>
    Public Class TFlxFormat
        Public Property Format As String = String.Empty
        Public Property WrapText As Boolean
        Public Property Locked As Boolean
    End Class

End Namespace

Namespace FlexCel.XlsAdapter

    Partial Public Class XlsFile

        ''' <summary>The data validation of a cell, or Nothing.</summary>
        Public Function GetDataValidation(pSheet As Integer, pRow As Integer, pCol As Integer) As TDataValidationInfo
            Dim _ws = _xl.Worksheet(pSheet)
            Dim _cell = _ws.Cell(pRow, pCol)
            For Each _dv In _ws.DataValidations
                If Not _dv.Ranges.Any(Function(r) r.Contains(_cell)) Then Continue For
                Dim _t As TDataValidationDataType
                Select Case _dv.AllowedValues
                    Case XLAllowedValues.WholeNumber : _t = TDataValidationDataType.WholeNumber
                    Case XLAllowedValues.Decimal : _t = TDataValidationDataType.Decimal
                    Case XLAllowedValues.List : _t = TDataValidationDataType.List
                    Case XLAllowedValues.Date : _t = TDataValidationDataType.Date
                    Case XLAllowedValues.Time : _t = TDataValidationDataType.Time
                    Case XLAllowedValues.TextLength : _t = TDataValidationDataType.TextLength
                    Case XLAllowedValues.Custom : _t = TDataValidationDataType.Custom
                    Case Else : _t = TDataValidationDataType.AnyValue
                End Select
                Dim _c As TDataValidationConditionType
                Select Case _dv.Operator
                    Case XLOperator.NotBetween : _c = TDataValidationConditionType.NotBetween
                    Case XLOperator.EqualTo : _c = TDataValidationConditionType.EqualTo
                    Case XLOperator.NotEqualTo : _c = TDataValidationConditionType.NotEqualTo
                    Case XLOperator.GreaterThan : _c = TDataValidationConditionType.GreaterThan
                    Case XLOperator.LessThan : _c = TDataValidationConditionType.LessThan
                    Case XLOperator.EqualOrGreaterThan : _c = TDataValidationConditionType.GreaterOrEqualThan
                    Case XLOperator.EqualOrLessThan : _c = TDataValidationConditionType.LessOrEqualThan
                    Case Else : _c = TDataValidationConditionType.Between
                End Select
                Dim _first = If(_t = TDataValidationDataType.List OrElse _t = TDataValidationDataType.Custom, _dv.Value, _dv.MinValue)
                Return New TDataValidationInfo With {.ValidationType = _t, .Condition = _c, .FirstFormula = If(_first, String.Empty),
                    .SecondFormula = If(_dv.MaxValue, String.Empty), .ErrorTitle = If(_dv.ErrorTitle, String.Empty),
                    .ErrorMessage = If(_dv.ErrorMessage, String.Empty), .ShowErrorBox = _dv.ShowErrorMessage, .IgnoreEmptyCells = _dv.IgnoreBlanks}
            Next
            Return Nothing
        End Function

        ''' <summary>The text of a cell's comment (empty when it has none).</summary>
        Public Function GetComment(pSheet As Integer, pRow As Integer, pCol As Integer) As String
            Dim _cell = _xl.Worksheet(pSheet).Cell(pRow, pCol)
            If Not _cell.HasComment Then Return String.Empty
            Return _cell.Comment.Text
        End Function

        ''' <summary>The format of a cell.</summary>
        Public Function GetCellFormat(pSheet As Integer, pRow As Integer, pCol As Integer) As TFlxFormat
            Dim _ws = _xl.Worksheet(pSheet)
            Dim _st = _ws.Cell(pRow, pCol).Style
            Dim _fmt = _st.NumberFormat.Format
            If String.IsNullOrEmpty(_fmt) AndAlso _st.NumberFormat.NumberFormatId >= 14 AndAlso _st.NumberFormat.NumberFormatId <= 22 Then _fmt = "yyyy-MM-dd"
            ' Locked is reported only while the sheet is protected; FlexCel's TFlxFormat.Locked
            ' gives the cell's own locked flag whether or not the sheet is protected.
            Return New TFlxFormat With {.Format = If(_fmt, String.Empty), .WrapText = _st.Alignment.WrapText, .Locked = _ws.IsProtected AndAlso _st.Protection.Locked}
        End Function

        ''' <summary>Makes a defined name refer to other cells of its sheet (a table range that grew).</summary>
        Public Sub ResizeNamedRange(pName As String, pRange As TXlsCellRange)
            For _i = 1 To NamedRangeCount
                Dim _nr = GetNamedRange(_i)
                If Not String.Equals(_nr.Name, pName, StringComparison.OrdinalIgnoreCase) Then Continue For
                Dim _ws = _xl.Worksheet(_nr.SheetIndex)
                Dim _named = If(_nr.NameSheetIndex > 0, _xl.Worksheet(_nr.NameSheetIndex).NamedRanges.NamedRange(_nr.Name), _xl.NamedRanges.NamedRange(_nr.Name))
                _named.SetRefersTo(_ws.Range(pRange.Top, pRange.Left, pRange.Bottom, pRange.Right))
                Return
            Next
        End Sub

        ''' <summary>The text a cell shows: a formula's result, a date or number in the cell's format (Excel's month "m" read as .NET's "M").</summary>
        Public Function GetStringFromCell(pSheet As Integer, pRow As Integer, pCol As Integer) As String
            Dim _v = GetCellValue(pSheet, pRow, pCol)
            If TypeOf _v Is TFormula Then _v = CType(_v, TFormula).Result
            If _v Is Nothing Then Return String.Empty
            Dim _fmt = GetCellFormat(pSheet, pRow, pCol).Format
            Try
                If TypeOf _v Is Date Then
                    If String.IsNullOrEmpty(_fmt) OrElse _fmt.Contains("""") Then Return CDate(_v).ToString("yyyy-MM-dd")
                    ' Date and number text comes only from this m-to-M swap or a .NET format
                    ' string; FlexCel's GetStringFromCell renders the value through Excel's own
                    ' format rules and returns a TRichString.
                    Return CDate(_v).ToString(If(_fmt.IndexOf("h"c) >= 0, _fmt, _fmt.Replace("m"c, "M"c)))
                End If
                If (TypeOf _v Is Double OrElse TypeOf _v Is Decimal) AndAlso Not String.IsNullOrEmpty(_fmt) AndAlso _fmt <> "General" AndAlso _fmt.IndexOfAny("0#".ToCharArray()) >= 0 Then
                    Return CDbl(_v).ToString(_fmt)
                End If
            Catch ex As FormatException
            End Try
            Return Convert.ToString(_v)
        End Function

    End Class

End Namespace
