' Stand-in for Csla's SmartDate: a date that may be empty, with text and database forms.
Imports System.Globalization

Namespace Csla

    <Serializable()>
    Public Structure SmartDate
        Implements IComparable

        Private _date As Date
        Private _initialized As Boolean

        Public Sub New(value As Date)
            _date = value
            ' A MinValue date is always empty here, while Csla's SmartDate can be told to treat
            ' empty as the maximum date instead.
            _initialized = value <> Date.MinValue
        End Sub

        Public Sub New(value As String)
            Dim _parsed = Parse(value)
            _date = _parsed._date
            _initialized = _parsed._initialized
        End Sub

        Public ReadOnly Property IsEmpty As Boolean
            Get
                Return Not _initialized
            End Get
        End Property

        Public ReadOnly Property [Date] As Date
            Get
                Return If(_initialized, _date, Date.MinValue)
            End Get
        End Property

        ''' <summary>The text of the date in the short date format; empty for an empty date.</summary>
        Public ReadOnly Property Text As String
            Get
                ' Read-only here, while Csla's SmartDate also lets Text be set, parsing it as
                ' Parse does.
                Return If(_initialized, _date.ToString("d", CultureInfo.CurrentCulture), String.Empty)
            End Get
        End Property

        ''' <summary>Empty text gives an empty date; "t"/"today" today; otherwise the text is read as a date.</summary>
        Public Shared Function Parse(value As String) As SmartDate
            If String.IsNullOrWhiteSpace(value) Then Return New SmartDate()
            Dim _text = value.Trim()
            Select Case _text.ToLowerInvariant()
                Case "t", "today", "."
                    Return New SmartDate(Today)
                Case "+"
                    Return New SmartDate(Today.AddDays(1))
                Case "-"
                    Return New SmartDate(Today.AddDays(-1))
            End Select
            Dim _d As Date
            If Date.TryParse(_text, CultureInfo.CurrentCulture, DateTimeStyles.RoundtripKind, _d) OrElse
               Date.TryParse(_text, CultureInfo.InvariantCulture, DateTimeStyles.RoundtripKind, _d) OrElse
               Date.TryParseExact(_text, {"yyyyMMdd", "yyyyMMddHHmmss"}, CultureInfo.InvariantCulture, DateTimeStyles.None, _d) Then
                Return New SmartDate(_d)
            End If
            Throw New ArgumentException(String.Format("String value can not be converted to a date: {0}", value))
        End Function

        Public Function CompareTo(obj As Object) As Integer Implements IComparable.CompareTo
            Dim _other = If(TypeOf obj Is SmartDate, DirectCast(obj, SmartDate), New SmartDate(CDate(obj)))
            Return Me.Date.CompareTo(_other.Date)
        End Function

        Public Overrides Function ToString() As String
            Return Text
        End Function
    End Structure

End Namespace
