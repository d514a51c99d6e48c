Imports System.Globalization

Namespace BO

    ''' <summary>
    ''' The working calendar of the data store, read once per evaluation:
    ''' weekend days from setting WeekEnd (day names or numbers 0=Sunday..6=Saturday, default "Sat,Sun"),
    ''' holidays from table HOL (HolDate, Descriptn) and day overrides from table CAL (CalDate, DayType:
    ''' W = working day, H = holiday, O = day off), which take precedence over the weekend rule.
    ''' </summary>
    Friend Class WorkCalendar
        Private ReadOnly _weekend As New HashSet(Of DayOfWeek)
        Private ReadOnly _holidays As New HashSet(Of Date)
        Private ReadOnly _overrides As New Dictionary(Of Date, String)

        Friend Sub New()
            For Each _p In SpreadArgs.Setting("WeekEnd", "Sat,Sun").Split({","c, ";"c, " "c}, StringSplitOptions.RemoveEmptyEntries)
                Dim _n As Integer
                If Integer.TryParse(_p, _n) Then
                    _weekend.Add(CType(_n Mod 7, DayOfWeek))
                Else
                    For Each _d As DayOfWeek In [Enum].GetValues(GetType(DayOfWeek))
                        If _d.ToString().StartsWith(_p, StringComparison.OrdinalIgnoreCase) Then _weekend.Add(_d)
                    Next
                End If
            Next
            Dim _hol = DataStore.Load("HOL")
            Dim _hc = SpreadArgs.Col(_hol, "HolDate", "Date")
            If _hc IsNot Nothing Then
                For Each _r As DataRow In _hol.Rows
                    Dim _d = SpreadArgs.ToDate(SpreadArgs.Text(_r, _hc))
                    If _d.HasValue Then _holidays.Add(_d.Value)
                Next
            End If
            Dim _cal = DataStore.Load("CAL")
            Dim _cc = SpreadArgs.Col(_cal, "CalDate", "Date"), _tc = SpreadArgs.Col(_cal, "DayType", "Type")
            If _cc IsNot Nothing AndAlso _tc IsNot Nothing Then
                For Each _r As DataRow In _cal.Rows
                    Dim _d = SpreadArgs.ToDate(SpreadArgs.Text(_r, _cc))
                    If _d.HasValue Then _overrides(_d.Value) = SpreadArgs.Text(_r, _tc).ToUpperInvariant()
                Next
            End If
        End Sub

        Friend Function IsWeekEnd(pDate As Date) As Boolean
            Return _weekend.Contains(pDate.DayOfWeek)
        End Function

        Friend Function IsHoliday(pDate As Date) As Boolean
            Dim _t As String = Nothing
            If _overrides.TryGetValue(pDate.Date, _t) Then Return _t.StartsWith("H")
            Return _holidays.Contains(pDate.Date)
        End Function

        Friend Function IsWorkingDay(pDate As Date) As Boolean
            Dim _t As String = Nothing
            If _overrides.TryGetValue(pDate.Date, _t) Then Return _t.StartsWith("W")
            Return Not IsWeekEnd(pDate) AndAlso Not _holidays.Contains(pDate.Date)
        End Function

        ''' <summary>Days from pFrom to pTo, both included, that pass the test (0 when pTo is before pFrom).</summary>
        Friend Shared Function CountDays(pFrom As Date, pTo As Date, pTest As Func(Of Date, Boolean)) As Integer
            Dim _n = 0, _d = pFrom.Date
            Do While _d <= pTo.Date
                If pTest(_d) Then _n += 1
                _d = _d.AddDays(1)
            Loop
            Return _n
        End Function

        ''' <summary>The date pDays working days after (or, when negative, before) pDate.</summary>
        Friend Function AddWorkingDays(pDate As Date, pDays As Integer) As Date
            Dim _d = pDate.Date, _step = Math.Sign(pDays), _left = Math.Abs(pDays)
            Do While _left > 0
                _d = _d.AddDays(_step)
                If IsWorkingDay(_d) Then _left -= 1
            Loop
            Return _d
        End Function

        ''' <summary>The first day of the week: setting FirstDayOfWeek (name or 0=Sunday..6), default Monday.</summary>
        Friend Shared Function FirstDayOfWeek() As DayOfWeek
            Dim _s = SpreadArgs.Setting("FirstDayOfWeek", "Monday"), _n As Integer
            If Integer.TryParse(_s, _n) Then Return CType(_n Mod 7, DayOfWeek)
            For Each _d As DayOfWeek In [Enum].GetValues(GetType(DayOfWeek))
                If _d.ToString().StartsWith(_s, StringComparison.OrdinalIgnoreCase) Then Return _d
            Next
            Return DayOfWeek.Monday
        End Function

        Friend Shared Function WeekStart(pDate As Date, Optional pFirst As DayOfWeek? = Nothing) As Date
            Dim _first = If(pFirst, FirstDayOfWeek())
            Return pDate.Date.AddDays(-((7 + pDate.DayOfWeek - _first) Mod 7))
        End Function
    End Class

End Namespace
