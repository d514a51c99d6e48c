Imports System.Globalization
Imports System.Text.RegularExpressions

Namespace BO

#Region "Day counts"
    ''' <summary>DayCount([from], [to]): calendar days from..to, both included. From defaults to the first day of
    ''' this month, to to the last day of from's month (so DayCount() is the number of days of this month).</summary>
    Public Class DayCount_Imp
        Inherits SpreadImpBase
        Protected Shared Function From(args As Object()) As Date
            Return ArgDate(args, 0, New Date(Date.Today.Year, Date.Today.Month, 1))
        End Function
        Protected Shared Function [To](args As Object()) As Date
            Dim _f = From(args)
            Return ArgDate(args, 1, New Date(_f.Year, _f.Month, 1).AddMonths(1).AddDays(-1))
        End Function
        Public Overrides Function Evaluate(args As Object()) As Object
            Return CDbl(WorkCalendar.CountDays(From(args), [To](args), Function(d) True))
        End Function
    End Class

    ''' <summary>WDayCount([from], [to]): working days of the calendar in from..to (defaults as DayCount).</summary>
    Public Class WDayCount_Imp
        Inherits DayCount_Imp
        Public Overrides Function Evaluate(args As Object()) As Object
            Dim _cal As New WorkCalendar
            Return CDbl(WorkCalendar.CountDays(From(args), [To](args), AddressOf _cal.IsWorkingDay))
        End Function
    End Class

    ''' <summary>HDayCount([from], [to]): holidays of the calendar in from..to (defaults as DayCount).</summary>
    Public Class HDayCount_Imp
        Inherits DayCount_Imp
        Public Overrides Function Evaluate(args As Object()) As Object
            Dim _cal As New WorkCalendar
            Return CDbl(WorkCalendar.CountDays(From(args), [To](args), AddressOf _cal.IsHoliday))
        End Function
    End Class

    ''' <summary>ADayCount(from, to, [basis]): days from one date to the other by a day-count basis:
    ''' A or 0 (default) actual days, U or 1 30/360 (US), E or 2 30E/360 (European).</summary>
    Public Class ADayCount_Imp
        Inherits SpreadImpBase
        Public Overrides Function Evaluate(args As Object()) As Object
            Dim _f = ArgDate(args, 0, Date.Today), _t = ArgDate(args, 1, Date.Today)
            Dim _basis = ArgStr(args, 2, "A").ToUpperInvariant()
            If _basis = "A" OrElse _basis = "0" OrElse _basis = "ACT" Then Return CDbl((_t - _f).Days)
            Dim _d1 = _f.Day, _d2 = _t.Day
            If _basis = "E" OrElse _basis = "2" Then
                _d1 = Math.Min(_d1, 30) : _d2 = Math.Min(_d2, 30)
            Else
                If _d1 = 31 OrElse (_f.Month = 2 AndAlso _f.AddDays(1).Month = 3) Then _d1 = 30
                If _d2 = 31 AndAlso _d1 >= 30 Then _d2 = 30
            End If
            Return CDbl((_t.Year - _f.Year) * 360 + (_t.Month - _f.Month) * 30 + _d2 - _d1)
        End Function
    End Class

    ''' <summary>DayDiff(from, to): days from one date to the other (negative when to is earlier).</summary>
    Public Class DayDiff_Imp
        Inherits SpreadImpBase
        Public Overrides Function Evaluate(args As Object()) As Object
            Return CDbl((ArgDate(args, 1, Date.Today) - ArgDate(args, 0, Date.Today)).Days)
        End Function
    End Class

    ''' <summary>DayIntersect(from1, to1, from2, to2): days (both ends included) that the two ranges share.</summary>
    Public Class DayIntersect_Imp
        Inherits SpreadImpBase
        Protected Overridable Function Test() As Func(Of Date, Boolean)
            Return Function(d) True
        End Function
        Public Overrides Function Evaluate(args As Object()) As Object
            Dim _f1 = ArgDate(args, 0, Date.Today), _t1 = ArgDate(args, 1, Date.Today)
            Dim _f2 = ArgDate(args, 2, Date.Today), _t2 = ArgDate(args, 3, Date.Today)
            Return CDbl(WorkCalendar.CountDays(If(_f1 > _f2, _f1, _f2), If(_t1 < _t2, _t1, _t2), Test()))
        End Function
    End Class

    ''' <summary>WDayIntersect(from1, to1, from2, to2): working days that the two ranges share.</summary>
    Public Class WDayIntersect_Imp
        Inherits DayIntersect_Imp
        Protected Overrides Function Test() As Func(Of Date, Boolean)
            Return AddressOf New WorkCalendar().IsWorkingDay
        End Function
    End Class
#End Region

#Region "Dates"
    ''' <summary>DateOffset(date, [offset]): the date moved by an offset: a number of days, or a text of terms
    ''' such as "+3M", "-2W", "1Y-1D" (units D days, W weeks, M months, Q quarters, Y years; D when left out).</summary>
    Public Class DATEOFFSET_Imp
        Inherits SpreadImpBase
        Public Overrides Function Evaluate(args As Object()) As Object
            Dim _d = ArgDate(args, 0, Date.Today)
            Dim _off = Arg(args, 1)
            If TypeOf _off Is Double Then Return DateText(_d.AddDays(CDbl(_off)))
            Dim _terms = Regex.Matches(Convert.ToString(_off), "([+-]?\s*\d+)\s*([DWMQY]?)", RegexOptions.IgnoreCase)
            If _off IsNot Nothing AndAlso _terms.Count = 0 Then Return "#VALUE!"
            For Each _m As Match In _terms
                Dim _n = CInt(_m.Groups(1).Value.Replace(" ", ""))
                Select Case _m.Groups(2).Value.ToUpperInvariant()
                    Case "W" : _d = _d.AddDays(7 * _n)
                    Case "M" : _d = _d.AddMonths(_n)
                    Case "Q" : _d = _d.AddMonths(3 * _n)
                    Case "Y" : _d = _d.AddYears(_n)
                    Case Else : _d = _d.AddDays(_n)
                End Select
            Next
            Return DateText(_d)
        End Function
    End Class

    ''' <summary>SDate(date, [format]): a date, written as a date, a serial number or an expression (T, T+n, T-n,
    ''' BOW/EOW, BOM/EOM, BOQ/EOQ, BOY/EOY: begin / end of this week, month, quarter, year), in a format
    ''' (default yyyy-MM-dd, invariant culture).</summary>
    Public Class SDate_Imp
        Inherits SpreadImpBase
        Public Overrides Function Evaluate(args As Object()) As Object
            Dim _d As Date, _t = Date.Today
            Dim _m = Regex.Match(ArgStr(args, 0), "^(BO|EO)([WMQY])$", RegexOptions.IgnoreCase)
            If _m.Success Then
                Dim _unit = _m.Groups(2).Value.ToUpperInvariant()
                Dim _first = If(_unit = "W", WorkCalendar.WeekStart(_t), If(_unit = "Y", New Date(_t.Year, 1, 1),
                                New Date(_t.Year, If(_unit = "Q", (_t.Month - 1) \ 3 * 3 + 1, _t.Month), 1)))
                Dim _next = If(_unit = "W", _first.AddDays(7), _first.AddMonths(If(_unit = "M", 1, If(_unit = "Q", 3, 12))))
                _d = If(_m.Groups(1).Value.ToUpperInvariant() = "BO", _first, _next.AddDays(-1))
            Else
                Dim _v = SpreadArgs.ToDate(Arg(args, 0))
                If Not _v.HasValue Then Return "#VALUE!"
                _d = _v.Value
            End If
            Return _d.ToString(ArgStr(args, 1, "yyyy-MM-dd"), CultureInfo.InvariantCulture)
        End Function
    End Class

    ''' <summary>STime(date, [method]): the time unit holding a date, by method: D day yyyy-MM-dd (default),
    ''' W week yyyy-Www, M month yyyy-MM, Q quarter yyyy-Qn, Y year yyyy, P fiscal period PPP/YYYY.</summary>
    Public Class STime_Imp
        Inherits SpreadImpBase
        Public Overrides Function Evaluate(args As Object()) As Object
            Dim _d = ArgDate(args, 0, Date.Today)
            Select Case ArgStr(args, 1, "D").ToUpperInvariant()
                Case "W"
                    Dim _first = WorkCalendar.FirstDayOfWeek()
                    Return String.Format("{0:0000}-W{1:00}", WorkCalendar.WeekStart(_d, _first).AddDays(3).Year,
                                         CultureInfo.InvariantCulture.Calendar.GetWeekOfYear(_d, CalendarWeekRule.FirstFourDayWeek, _first))
                Case "M" : Return _d.ToString("yyyy-MM", CultureInfo.InvariantCulture)
                Case "Q" : Return String.Format("{0:0000}-Q{1}", _d.Year, (_d.Month - 1) \ 3 + 1)
                Case "Y" : Return _d.Year.ToString("0000")
                Case "P" : Return FiscalPeriod.OfDate(_d).Format()
                Case Else : Return DateText(_d)
            End Select
        End Function
    End Class

    ''' <summary>Week(date, [first day], [rule]): the week number of a date. First day of the week: 1 = Sunday ..
    ''' 7 = Saturday or a day name (default setting FirstDayOfWeek, Monday); rule: 0 the week of 1 January,
    ''' 1 the first full week, 2 the first week of four days (default).</summary>
    Public Class Week_Imp
        Inherits SpreadImpBase
        Public Overrides Function Evaluate(args As Object()) As Object
            Dim _first = WorkCalendar.FirstDayOfWeek()
            Dim _v = Arg(args, 1)
            If TypeOf _v Is Double Then
                _first = CType((CInt(_v) + 6) Mod 7, DayOfWeek)
            ElseIf _v IsNot Nothing Then
                For Each _d As DayOfWeek In [Enum].GetValues(GetType(DayOfWeek))
                    If _d.ToString().StartsWith(CStr(_v), StringComparison.OrdinalIgnoreCase) Then _first = _d
                Next
            End If
            Dim _rule = CType(Math.Max(0, Math.Min(2, CInt(ArgNum(args, 2, 2)))), CalendarWeekRule)
            Dim _date = ArgDate(args, 0, Date.Today)
            ' a week of four days belongs to the year holding its fourth day (so 30 Dec 2024 is week 1)
            If _rule = CalendarWeekRule.FirstFourDayWeek Then _date = WorkCalendar.WeekStart(_date, _first).AddDays(3)
            Return CDbl(CultureInfo.InvariantCulture.Calendar.GetWeekOfYear(_date, _rule, _first))
        End Function
    End Class

    ''' <summary>WeekStart(date): the first day of the date's week (setting FirstDayOfWeek, default Monday).</summary>
    Public Class WeekStart_Imp
        Inherits SpreadImpBase
        Public Overrides Function Evaluate(args As Object()) As Object
            Return DateText(WorkCalendar.WeekStart(ArgDate(args, 0, Date.Today)))
        End Function
    End Class

    ''' <summary>WeekEnd(date): the last day of the date's week.</summary>
    Public Class WeekEnd_Imp
        Inherits SpreadImpBase
        Public Overrides Function Evaluate(args As Object()) As Object
            Return DateText(WorkCalendar.WeekStart(ArgDate(args, 0, Date.Today)).AddDays(6))
        End Function
    End Class

    ''' <summary>YEF([date]): first day of the week of a date (default today).</summary>
    Public Class YEF_Imp
        Inherits WeekStart_Imp
    End Class

    ''' <summary>YH([date]): last day of the week of a date (default today).</summary>
    Public Class YH_Imp
        Inherits WeekEnd_Imp
    End Class

    ''' <summary>WDateOffset(date, n): the date n working days later (earlier when n is negative); with n = 0 the
    ''' date itself when it is a working day, else the next working day.</summary>
    Public Class WDateOffset_Imp
        Inherits SpreadImpBase
        Public Overrides Function Evaluate(args As Object()) As Object
            Dim _cal As New WorkCalendar
            Dim _d = ArgDate(args, 0, Date.Today), _n = CInt(ArgNum(args, 1))
            If _n = 0 Then
                Do While Not _cal.IsWorkingDay(_d)
                    _d = _d.AddDays(1)
                Loop
                Return DateText(_d)
            End If
            Return DateText(_cal.AddWorkingDays(_d, _n))
        End Function
    End Class

    ''' <summary>IsWorkingDay(date): whether the calendar makes the date a working day.</summary>
    Public Class IsWorkingDay_Imp
        Inherits SpreadImpBase
        Public Overrides Function Evaluate(args As Object()) As Object
            Return New WorkCalendar().IsWorkingDay(ArgDate(args, 0, Date.Today))
        End Function
    End Class

    ''' <summary>IsWeekEnd(date): whether the date falls on a weekend day (setting WeekEnd).</summary>
    Public Class IsWeekEnd_Imp
        Inherits SpreadImpBase
        Public Overrides Function Evaluate(args As Object()) As Object
            Return New WorkCalendar().IsWeekEnd(ArgDate(args, 0, Date.Today))
        End Function
    End Class

    ''' <summary>IsHoliday(date): whether the date is a holiday of the calendar.</summary>
    Public Class IsHoliday_Imp
        Inherits SpreadImpBase
        Public Overrides Function Evaluate(args As Object()) As Object
            Return New WorkCalendar().IsHoliday(ArgDate(args, 0, Date.Today))
        End Function
    End Class
#End Region

End Namespace
