Imports System.Globalization
Imports System.Text.RegularExpressions

Namespace BO

    ''' <summary>
    ''' Base of the spreadsheet function implementations (velvatix.UI.Spread hands each formula's arguments here).
    ''' The arguments are the spreadsheet's ParameterValue objects, only as many as the formula gives; they are read
    ''' late-bound (IsEmpty/IsBoolean/IsNumeric/IsText and the matching ...Value), plain values are taken as they are.
    ''' Results are a Double, a String or a Boolean; dates are returned as text yyyy-MM-dd.
    ''' </summary>
    Public MustInherit Class SpreadImpBase
        Public MustOverride Function Evaluate(args As Object()) As Object

        ''' <summary>The plain value of argument pIndex (0-based): Nothing when absent or empty.</summary>
        Protected Shared Function Arg(args As Object(), pIndex As Integer) As Object
            If args Is Nothing OrElse pIndex >= args.Length Then Return Nothing
            Return SpreadArgs.Plain(args(pIndex))
        End Function

        Protected Shared Function ArgStr(args As Object(), pIndex As Integer, Optional pDefault As String = "") As String
            Dim _v = Arg(args, pIndex)
            If _v Is Nothing Then Return pDefault
            If TypeOf _v Is Double Then Return CDbl(_v).ToString(CultureInfo.InvariantCulture)
            Return Convert.ToString(_v, CultureInfo.InvariantCulture)
        End Function

        Protected Shared Function ArgNum(args As Object(), pIndex As Integer, Optional pDefault As Double = 0) As Double
            Dim _v = Arg(args, pIndex)
            Dim _d As Double
            If TypeOf _v Is Double Then Return CDbl(_v)
            If TypeOf _v Is Boolean Then Return If(CBool(_v), 1, 0)
            If TypeOf _v Is String AndAlso Double.TryParse(CStr(_v), NumberStyles.Float, CultureInfo.InvariantCulture, _d) Then Return _d
            Return pDefault
        End Function

        ''' <summary>Argument pIndex as a date; pDefault only when it is missing. One given that is no date stops the
        ''' function, so its cell shows #VALUE!.</summary>
        Protected Shared Function ArgDate(args As Object(), pIndex As Integer, pDefault As Date) As Date
            Dim _v = Arg(args, pIndex), _d = SpreadArgs.ToDate(_v)
            If _v IsNot Nothing AndAlso Not _d.HasValue Then Throw New FormatException("Not a date: " & CStr(_v))
            Return If(_d.HasValue, _d.Value, pDefault)
        End Function

        Protected Shared Function ArgBool(args As Object(), pIndex As Integer, Optional pDefault As Boolean = False) As Boolean
            Dim _v = Arg(args, pIndex)
            If _v Is Nothing Then Return pDefault
            If TypeOf _v Is Boolean Then Return CBool(_v)
            If TypeOf _v Is Double Then Return CDbl(_v) <> 0
            Return Regex.IsMatch(CStr(_v), "^(Y|YES|T|TRUE|1|X)$", RegexOptions.IgnoreCase)
        End Function

        ''' <summary>A date as the functions return it.</summary>
        Protected Shared Function DateText(pDate As Date) As String
            Return pDate.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture)
        End Function
    End Class

    ''' <summary>Reading the arguments and the records the functions share.</summary>
    Friend Module SpreadArgs

        Friend Function Plain(pArg As Object) As Object
            If pArg Is Nothing OrElse TypeOf pArg Is DBNull Then Return Nothing
            If TypeOf pArg Is String OrElse TypeOf pArg Is Boolean OrElse TypeOf pArg Is Date Then Return pArg
            If TypeOf pArg Is IConvertible Then Return Convert.ToDouble(pArg)
            Dim _pv As Object = pArg
            If _pv.IsEmpty OrElse _pv.IsError Then Return Nothing
            If _pv.IsBoolean Then Return CBool(_pv.BooleanValue)
            If _pv.IsNumeric Then Return CDbl(_pv.NumericValue)
            If _pv.IsText Then Return CStr(_pv.TextValue)
            Return Nothing
        End Function

        Private ReadOnly _dateFormats As String() = {"yyyy-MM-dd", "yyyy-MM-ddTHH:mm:ss", "yyyy-MM-dd HH:mm:ss", "dd/MM/yyyy", "d/M/yyyy", "yyyyMMdd", "dd.MM.yyyy", "yyyy/MM/dd"}

        ''' <summary>A date from a serial number, a date, or a text: a date in a usual form, or a short expression
        ''' T (today), T+n / T-n (days from today), + (tomorrow), - (yesterday).</summary>
        Friend Function ToDate(pValue As Object) As Date?
            If pValue Is Nothing Then Return Nothing
            If TypeOf pValue Is Date Then Return CDate(pValue).Date
            If TypeOf pValue Is Double Then Return Date.FromOADate(CDbl(pValue)).Date
            Dim _s = CStr(pValue).Trim()
            If _s = String.Empty Then Return Nothing
            Dim _m = Regex.Match(_s, "^(T|TODAY)?\s*([+-])\s*(\d*)$|^(T|TODAY)$", RegexOptions.IgnoreCase)
            If _m.Success Then
                If _m.Groups(4).Success Then Return Date.Today
                Dim _n = If(_m.Groups(3).Value = String.Empty, 1, CInt(_m.Groups(3).Value))
                Return Date.Today.AddDays(If(_m.Groups(2).Value = "-", -_n, _n))
            End If
            Dim _d As Date, _num As Double
            If Date.TryParseExact(_s, _dateFormats, CultureInfo.InvariantCulture, DateTimeStyles.None, _d) Then Return _d.Date
            If Double.TryParse(_s, NumberStyles.Float, CultureInfo.InvariantCulture, _num) AndAlso _num > 0 AndAlso _num < 2958466 Then Return Date.FromOADate(_num).Date
            If Date.TryParse(_s, CultureInfo.CurrentCulture, DateTimeStyles.None, _d) Then Return _d.Date
            If Date.TryParse(_s, CultureInfo.InvariantCulture, DateTimeStyles.None, _d) Then Return _d.Date
            Return Nothing
        End Function

#Region "Records"
        ''' <summary>The column of a table whose name is one of pNames (any case), Nothing when none.</summary>
        Friend Function Col(pTable As DataTable, ParamArray pNames As String()) As DataColumn
            For Each _n In pNames
                If pTable.Columns.Contains(_n) Then Return pTable.Columns(_n)
            Next
            Return Nothing
        End Function

        Friend Function Text(pRow As DataRow, pCol As DataColumn) As String
            If pRow Is Nothing OrElse pCol Is Nothing OrElse pRow.IsNull(pCol) Then Return String.Empty
            Return Convert.ToString(pRow(pCol), CultureInfo.InvariantCulture).Trim()
        End Function

        ''' <summary>The value of a setting (table SETTING: Code, Value), pDefault when it is not set.</summary>
        Friend Function Setting(pCode As String, Optional pDefault As String = "") As String
            Dim _t = DataStore.Load("SETTING")
            Dim _code = Col(_t, "Code"), _value = Col(_t, "Value")
            If _code Is Nothing Then Return pDefault
            Dim _row = _t.AsEnumerable().FirstOrDefault(Function(r) Text(r, _code).Equals(pCode, StringComparison.OrdinalIgnoreCase))
            Dim _s = Text(_row, _value)
            Return If(_s = String.Empty, pDefault, _s)
        End Function

        Friend Function CurrentUser() As String
            Return Context.velvatixContext.CurrentUserCode
        End Function
#End Region

    End Module

End Namespace
