Imports System.Globalization
Imports System.Text.RegularExpressions

''' <summary>An accounting period (a month of a year) that may be empty, written as the period and year: "003/2024".</summary>
''' <remarks>Text may be written "003/2024", "3/2024", "2024/3", "2024003", "2024-03", or as a shortcut: "T", "C" or "."
''' for the current period, "P" or "-" for the previous one, "N" or "+" for the next one.</remarks>
<Serializable()>
Public Class SmartPeriod
    Private _year As Integer
    Private _period As Integer

    Public Sub New()
    End Sub

    Public Sub New(pText As String)
        Text = pText
    End Sub

    Public Sub New(pYear As Integer, pPeriod As Integer)
        _year = pYear
        _period = pPeriod
    End Sub

    Public ReadOnly Property Year As Integer
        Get
            Return _year
        End Get
    End Property

    ''' <summary>The period of the year, 1 to 12 (0 when empty).</summary>
    Public ReadOnly Property Period As Integer
        Get
            Return _period
        End Get
    End Property

    Public ReadOnly Property IsEmpty As Boolean
        Get
            Return _year = 0 OrElse _period = 0
        End Get
    End Property

    ''' <summary>The period as "PPP/YYYY"; empty for an empty period. Setting it reads any of the accepted forms.</summary>
    Public Property Text As String
        Get
            If IsEmpty Then Return String.Empty
            Return String.Format("{0:000}/{1:0000}", _period, _year)
        End Get
        Set(value As String)
            Dim _parsed = Parse(value)
            _year = _parsed._year
            _period = _parsed._period
        End Set
    End Property

    ''' <summary>The period of a text (see the remarks of the class); an empty period for empty or unreadable text.</summary>
    Public Shared Function Parse(pText As String) As SmartPeriod
        If String.IsNullOrWhiteSpace(pText) Then Return New SmartPeriod()
        Dim _text = pText.Trim()
        Select Case _text.ToUpperInvariant()
            Case "T", "C", "."
                Return OfDate(Today)
            Case "P", "-"
                Return OfDate(Today.AddMonths(-1))
            Case "N", "+"
                Return OfDate(Today.AddMonths(1))
        End Select
        Dim _m = Regex.Match(_text, "^(\d{1,3})\s*[/\.\-]\s*(\d{4})$")
        If _m.Success Then Return Checked(CInt(_m.Groups(2).Value), CInt(_m.Groups(1).Value))
        _m = Regex.Match(_text, "^(\d{4})\s*[/\.\-]\s*(\d{1,3})$")
        If _m.Success Then Return Checked(CInt(_m.Groups(1).Value), CInt(_m.Groups(2).Value))
        _m = Regex.Match(_text, "^(\d{4})(\d{2,3})$")
        If _m.Success Then Return Checked(CInt(_m.Groups(1).Value), CInt(_m.Groups(2).Value))
        Dim _date As Date
        If Date.TryParse(_text, CultureInfo.CurrentCulture, DateTimeStyles.None, _date) Then Return OfDate(_date)
        Return New SmartPeriod()
    End Function

    Private Shared Function Checked(pYear As Integer, pPeriod As Integer) As SmartPeriod
        If pPeriod < 1 OrElse pPeriod > 12 OrElse pYear < 1 Then Return New SmartPeriod()
        Return New SmartPeriod(pYear, pPeriod)
    End Function

    ''' <summary>The period a date falls in.</summary>
    Public Shared Function OfDate(pDate As Date) As SmartPeriod
        Return New SmartPeriod(pDate.Year, pDate.Month)
    End Function

    ''' <summary>The same period (a SmartPeriod, or a text in any accepted form).</summary>
    Public Overrides Function Equals(obj As Object) As Boolean
        Dim _other As SmartPeriod = TryCast(obj, SmartPeriod)
        If _other Is Nothing Then
            If obj Is Nothing OrElse TypeOf obj Is DBNull Then Return IsEmpty
            _other = Parse(obj.ToString())
        End If
        Return _other._year = _year AndAlso _other._period = _period
    End Function

    Public Overrides Function GetHashCode() As Integer
        Return _year * 100 + _period
    End Function

    Public Overrides Function ToString() As String
        Return Text
    End Function

    ''' <summary>The period in a date format applied to its first day ("MM/yyyy", "MMM yyyy"); Text when pFormat is empty.</summary>
    Public Overloads Function ToString(pFormat As String) As String
        If IsEmpty OrElse String.IsNullOrEmpty(pFormat) Then Return Text
        Return New Date(_year, _period, 1).ToString(pFormat, CultureInfo.CurrentCulture)
    End Function
End Class

''' <summary>A time of day that may be empty, read from short forms: "n" (now), "13", "1330", "13:30:15", "1:30 pm".</summary>
<Serializable()>
Public Class SmartTime
    Private _time As TimeSpan
    Private _empty As Boolean = True

    Public Sub New()
    End Sub

    Public Sub New(pText As String)
        Dim _parsed = Parse(pText)
        _time = _parsed._time
        _empty = _parsed._empty
    End Sub

    Public Sub New(pTime As TimeSpan)
        _time = pTime
        _empty = False
    End Sub

    Public ReadOnly Property IsEmpty As Boolean
        Get
            Return _empty
        End Get
    End Property

    Public ReadOnly Property Time As TimeSpan
        Get
            Return _time
        End Get
    End Property

    ''' <summary>The time of a text; an empty time for empty text. Unreadable text throws an ArgumentException.</summary>
    Public Shared Function Parse(pText As String) As SmartTime
        If String.IsNullOrWhiteSpace(pText) Then Return New SmartTime()
        Dim _text = pText.Trim()
        If _text.Equals("n", StringComparison.OrdinalIgnoreCase) OrElse _text.Equals("now", StringComparison.OrdinalIgnoreCase) OrElse _text = "." Then
            Return New SmartTime(New TimeSpan(Now.Hour, Now.Minute, Now.Second))
        End If
        ' Digits only: "9" or "13" are hours, "930" or "1330" hours and minutes, "133015" with seconds.
        Dim _digits = If(Regex.IsMatch(_text, "^\d{3}$|^\d{5}$"), "0" & _text, _text)
        Dim _m = Regex.Match(_digits, "^(\d{1,2})(\d{2})?(\d{2})?$")
        If _m.Success Then
            Dim _h = CInt(_m.Groups(1).Value)
            Dim _min = If(_m.Groups(2).Success, CInt(_m.Groups(2).Value), 0)
            Dim _s = If(_m.Groups(3).Success, CInt(_m.Groups(3).Value), 0)
            If _h < 24 AndAlso _min < 60 AndAlso _s < 60 Then Return New SmartTime(New TimeSpan(_h, _min, _s))
        End If
        Dim _date As Date
        If Date.TryParse(_text, CultureInfo.CurrentCulture, DateTimeStyles.NoCurrentDateDefault, _date) OrElse
           Date.TryParse(_text, CultureInfo.InvariantCulture, DateTimeStyles.NoCurrentDateDefault, _date) Then
            Return New SmartTime(_date.TimeOfDay)
        End If
        Throw New ArgumentException(String.Format("String value can not be converted to a time: {0}", pText))
    End Function

    ''' <summary>The time as "HH:mm:ss"; empty for an empty time.</summary>
    Public Overrides Function ToString() As String
        Return ToString("HH:mm:ss")
    End Function

    ''' <summary>The time in a date-time format ("HH:mm", "hh:mm tt"); empty for an empty time.</summary>
    Public Overloads Function ToString(pFormat As String) As String
        If _empty Then Return String.Empty
        Return Date.MinValue.Add(_time).ToString(If(String.IsNullOrEmpty(pFormat), "HH:mm:ss", pFormat), CultureInfo.CurrentCulture)
    End Function
End Class

''' <summary>A number typed as text, possibly as a sum: "1,234.5", "12*3+4", "(10-2)/4".</summary>
<Serializable()>
Public Class SmartFloat
    Private ReadOnly _value As Double

    Public Sub New(pText As String)
        _value = Evaluate(pText)
    End Sub

    ''' <summary>The number (0 for empty text).</summary>
    Public ReadOnly Property Float As Double
        Get
            Return _value
        End Get
    End Property

    ''' <summary>The value of a number or an arithmetic expression (+ - * / and parentheses). Unreadable text throws an ArgumentException.</summary>
    Public Shared Function Evaluate(pText As String) As Double
        If String.IsNullOrWhiteSpace(pText) Then Return 0
        Dim _value As Double
        If Double.TryParse(pText, NumberStyles.Any, CultureInfo.CurrentCulture, _value) Then Return _value
        If Double.TryParse(pText, NumberStyles.Any, CultureInfo.InvariantCulture, _value) Then Return _value
        Dim _expression = pText.Trim().Replace(CultureInfo.CurrentCulture.NumberFormat.NumberGroupSeparator, String.Empty)
        If CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator <> "." Then
            _expression = _expression.Replace(CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator, ".")
        End If
        If Not Regex.IsMatch(_expression, "^[0-9\.\s\+\-\*/\(\)]+$") Then
            Throw New ArgumentException(String.Format("String value can not be converted to a number: {0}", pText))
        End If
        Using _table As New DataTable()
            Return Convert.ToDouble(_table.Compute(_expression, String.Empty), CultureInfo.InvariantCulture)
        End Using
    End Function

    Public Overrides Function ToString() As String
        Return _value.ToString(CultureInfo.CurrentCulture)
    End Function
End Class
