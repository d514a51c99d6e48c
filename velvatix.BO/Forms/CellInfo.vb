' velvatix.BO Forms: CellInfo as its callers in velvatix.UI use it; members that no job reaches yet say what they are for.
Imports System.Globalization
Imports FlexCel.Core

Namespace BO.Forms

    ''' <summary>
    ''' One cell of a form: where it is (Sheet, Row, Col, CellAddress), what it holds (CellValue, Text, Formula), how it
    ''' shows (Format, data type, editor kind) and what it accepts (the cell's data validation). Setting Value parses the
    ''' entered text and marks the cell dirty when it differs from the shown text.
    ''' </summary>
    Partial Public Class CellInfo
        Inherits ExcelUIInfo

        Public Sub New()
        End Sub

        Public Property BackColor As Object

        ''' <summary>"Sheet1!B2".</summary>
        Public Property CellAddress As String = String.Empty

        ''' <summary>"S&lt;sheet&gt;_R&lt;row&gt;_C&lt;col&gt;": compared with the cells of the form's editable areas.</summary>
        Public ReadOnly Property CellCoordinate As String
            Get
                Return String.Format("S{0}_R{1}_C{2}", Sheet, Row, Col)
            End Get
        End Property

        ''' <summary>The cell's value as the workbook takes it (number, date, text or "=formula").</summary>
        Public Property CellValue As Object

        ''' <summary>
        ''' Checks a new value against the cell's data validation (list, whole number, decimal, date, time, text length);
        ''' an empty value passes when the validation ignores empty cells. A list given as a range is read from pXls.
        ''' On failure GetCellErrorMessage says why.
        ''' </summary>
        Public Function CheckCellValidation(pXls As FlexCel.XlsAdapter.XlsFile, pNewValue As String) As Boolean
            _errorMessage = String.Empty
            Dim _dv = TryCast(_validationInfo, TDataValidationInfo)
            If _dv Is Nothing Then Return True
            Dim _text = If(pNewValue, String.Empty).Trim()
            If _text = String.Empty Then
                If _dv.IgnoreEmptyCells Then Return True
                Return Fail(_dv, "A value is required")
            End If
            Select Case _dv.ValidationType
                Case TDataValidationDataType.List
                    Dim _list = If(TryCast(ValidationList, IEnumerable(Of String)), XlsInfoReader.ReadList(pXls, _dv.FirstFormula, Sheet))
                    If _list.Any(Function(s) String.Equals(s, _text, StringComparison.OrdinalIgnoreCase)) Then Return True
                    Return Fail(_dv, "The value must be one of: " & String.Join(", ", _list))
                Case TDataValidationDataType.WholeNumber, TDataValidationDataType.Decimal
                    Dim _d As Double
                    If Not Double.TryParse(_text, NumberStyles.Any, CultureInfo.InvariantCulture, _d) AndAlso Not Double.TryParse(_text, _d) Then Return Fail(_dv, "The value must be a number")
                    If _dv.ValidationType = TDataValidationDataType.WholeNumber AndAlso _d <> Math.Truncate(_d) Then Return Fail(_dv, "The value must be a whole number")
                    Return InBounds(_dv, _d, Function(s) ToDouble(s))
                Case TDataValidationDataType.Date, TDataValidationDataType.Time
                    Dim _dt As Date
                    If Not Date.TryParse(_text, _dt) Then Return Fail(_dv, "The value must be a date")
                    Return InBounds(_dv, If(_dv.ValidationType = TDataValidationDataType.Time, _dt.TimeOfDay.TotalDays, _dt.ToOADate()), Function(s) ToDateNumber(s))
                Case TDataValidationDataType.TextLength
                    Return InBounds(_dv, _text.Length, Function(s) ToDouble(s))
            End Select
            Return True
        End Function

        Private Function InBounds(pDv As TDataValidationInfo, pValue As Double, pBound As Func(Of String, Double?)) As Boolean
            Dim _a = pBound(pDv.FirstFormula)
            Dim _b = pBound(pDv.SecondFormula)
            Dim _ok = True
            Select Case pDv.Condition
                Case TDataValidationConditionType.Between : _ok = (Not _a.HasValue OrElse pValue >= _a.Value) AndAlso (Not _b.HasValue OrElse pValue <= _b.Value)
                Case TDataValidationConditionType.NotBetween : _ok = Not ((Not _a.HasValue OrElse pValue >= _a.Value) AndAlso (Not _b.HasValue OrElse pValue <= _b.Value))
                Case TDataValidationConditionType.EqualTo : _ok = Not _a.HasValue OrElse pValue = _a.Value
                Case TDataValidationConditionType.NotEqualTo : _ok = Not _a.HasValue OrElse pValue <> _a.Value
                Case TDataValidationConditionType.GreaterThan : _ok = Not _a.HasValue OrElse pValue > _a.Value
                Case TDataValidationConditionType.LessThan : _ok = Not _a.HasValue OrElse pValue < _a.Value
                Case TDataValidationConditionType.GreaterOrEqualThan : _ok = Not _a.HasValue OrElse pValue >= _a.Value
                Case TDataValidationConditionType.LessOrEqualThan : _ok = Not _a.HasValue OrElse pValue <= _a.Value
            End Select
            If _ok Then Return True
            Dim _range = If(pDv.Condition = TDataValidationConditionType.Between OrElse pDv.Condition = TDataValidationConditionType.NotBetween,
                            String.Format("{0} {1} - {2}", pDv.Condition, pDv.FirstFormula, pDv.SecondFormula), String.Format("{0} {1}", pDv.Condition, pDv.FirstFormula))
            Return Fail(pDv, "The value must be " & _range)
        End Function

        Private Shared Function ToDouble(pText As String) As Double?
            Dim _d As Double
            If Double.TryParse(If(pText, String.Empty).TrimStart("="c), NumberStyles.Any, CultureInfo.InvariantCulture, _d) Then Return _d
            Return Nothing
        End Function

        Private Shared Function ToDateNumber(pText As String) As Double?
            Dim _d = ToDouble(pText)
            If _d.HasValue Then Return _d
            Dim _dt As Date
            If Date.TryParse(If(pText, String.Empty).TrimStart("="c).Trim(""""c), _dt) Then Return _dt.ToOADate()
            Return Nothing
        End Function

        Private Function Fail(pDv As TDataValidationInfo, pDefault As String) As Boolean
            _errorMessage = If(String.IsNullOrEmpty(pDv.ErrorMessage), pDefault, pDv.ErrorMessage)
            Return False
        End Function

        ''' <summary>The kind of editor (the UI's CtrlType value: 0 none/text, 1 check box, 7 combo, 10 label...).</summary>
        Public Function ControlType() As Integer
            Return _controlType
        End Function
        Public _controlType As Integer

        ''' <summary>The lookup query (XLB/EB tag) a combo reads its rows from; empty when the cell has none.</summary>
        Public Property CurrentLookupTag As String = String.Empty

        ''' <summary>Set False when the cell lies outside the form's editable areas.</summary>
        Public Property EditableV45 As Boolean = True

        Public Property ForeColor As Object

        Public Property Format As CellFormat = New CellFormat

        ''' <summary>The cell's formula ("=..."), empty for a plain value.</summary>
        Public Property Formula As String = String.Empty

        Private _errorMessage As String = String.Empty

        ''' <summary>Why the last checked value was refused.</summary>
        Public ReadOnly Property GetCellErrorMessage As String
            Get
                Return _errorMessage
            End Get
        End Property

        ''' <summary>The title of the refusal: the validation's error title, else the cell's name.</summary>
        Public Function GetCellErrorMessageHeader() As String
            Dim _dv = TryCast(_validationInfo, TDataValidationInfo)
            If _dv IsNot Nothing AndAlso Not String.IsNullOrEmpty(_dv.ErrorTitle) Then Return _dv.ErrorTitle
            Return Convert.ToString(If(MappedToField, Name))
        End Function

        ''' <summary>The cell's parameters (its comment's "key=value" lines or pairs joined by "&amp;"), e.g. DisplayMember, ValueMember, LookupCode.</summary>
        Public Property Params As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)

        ''' <summary>A parameter of the cell, empty when it has none.</summary>
        Public Function GetParamValue(pName As String) As String
            Dim _v As String = Nothing
            If Params IsNot Nothing AndAlso Params.TryGetValue(pName, _v) Then Return _v
            Return String.Empty
        End Function

        Public Property GetShortCommandForNew As String = String.Empty

        Public Property HavingNewConditionalFormat As Boolean = False

        Public Property IconName As String = String.Empty

        ''' <summary>True once Value got a text other than the shown one.</summary>
        Public Property IsDirty As Boolean

        Public Property IsMultiValues As Boolean = False

        Public Property IsReadonly As Boolean = False

        ''' <summary>Does the cell's current text pass its validation (checked against the workbook it was read from).</summary>
        Public ReadOnly Property IsValid As Boolean
            Get
                Return CheckCellValidation(_xls, Text)
            End Get
        End Property
        Friend _xls As FlexCel.XlsAdapter.XlsFile

        Public Property ItemDic As Object

        ''' <summary>The values a lookup offers (the validation list as LOOKUPInfo), or Nothing.</summary>
        Public Property Items As Object()

        Public Property LookupCode As String = String.Empty

        Public Property MappedToField As String

        ''' <summary>
        ''' The entered text as the workbook should take it: a formula stays text, a number or date cell gets a number or
        ''' date when the text reads as one, a plain number typed into a text cell becomes a number (not one with leading zeros).
        ''' </summary>
        Public Function Parse(pText As String) As Object
            Dim _t = If(pText, String.Empty).Trim()
            If _t = String.Empty OrElse _t.StartsWith("=") Then Return _t
            Dim _d As Double
            Select Case _cellDataType
                Case CellDataType.Date
                    Dim _dt As Date
                    If Date.TryParse(_t, _dt) Then Return _dt
                Case CellDataType.Number
                    If Double.TryParse(_t, NumberStyles.Any, CultureInfo.InvariantCulture, _d) Then Return CLng(Math.Round(_d))
                Case CellDataType.Float, CellDataType.Money
                    If Double.TryParse(_t, NumberStyles.Any, CultureInfo.InvariantCulture, _d) Then Return _d
                Case CellDataType.Text
                    If System.Text.RegularExpressions.Regex.IsMatch(_t, "^-?(0|[1-9]\d*)(\.\d+)?$") Then Return Double.Parse(_t, CultureInfo.InvariantCulture)
            End Select
            Return _t
        End Function

        Public Property Row As Integer

        Public Property Sheet As Integer

        Public Property Col As Integer

        ''' <summary>The user is told when a value breaks the cell's validation.</summary>
        Public ReadOnly Property ShowErrorMessage As Boolean
            Get
                Dim _dv = TryCast(_validationInfo, TDataValidationInfo)
                Return _dv IsNot Nothing AndAlso _dv.ShowErrorBox
            End Get
        End Property

        ''' <summary>The formula the template put in the cell: an emptied cell gets it back.</summary>
        Public Property TemplateFormula As String = String.Empty

        ''' <summary>The text the cell shows.</summary>
        Public Property Text As String = String.Empty

        ''' <summary>The values a list validation allows (Nothing for other cells).</summary>
        Public Property ValidationList As List(Of String)

        ''' <summary>The entered text: CellValue gets it parsed, and the cell is dirty when it differs from Text.</summary>
        Public Property Value As Object
            Get
                Return CellValue
            End Get
            Set(value As Object)
                Dim _new = Convert.ToString(value)
                CellValue = Parse(_new)
                IsDirty = IsDirty OrElse Not String.Equals(_new.Trim(), If(Text, String.Empty).Trim())
            End Set
        End Property

        Public Property _cellDataType As CellDataType = CellDataType.Text

        ''' <summary>The order of the cell's editor on the form.</summary>
        Public Property _tabGroup As Integer

        ''' <summary>The cell's data validation (FlexCel's TDataValidationInfo), or Nothing.</summary>
        Public Property _validationInfo As Object

        Public Overrides Function ToString() As String
            Return If(String.IsNullOrEmpty(CellAddress), Convert.ToString(Name), CellAddress)
        End Function
    End Class

    ''' <summary>How a cell shows its value: number/date format text, wrapped (memo) and locked (read-only label).</summary>
    Public Class CellFormat
        Public Property Format As String = String.Empty
        Public Property WrapText As Boolean
        Public Property Locked As Boolean
    End Class

End Namespace
