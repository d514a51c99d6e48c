Namespace BO

#Region "Periods"
    ''' <summary>PERIODDIFF(period1, period2): the number of periods from period1 to period2.</summary>
    Public Class PERIODDIFF_Imp
        Inherits SpreadImpBase
        Public Overrides Function Evaluate(args As Object()) As Object
            Dim _p1 = FiscalPeriod.Parse(Arg(args, 0)), _p2 = FiscalPeriod.Parse(Arg(args, 1))
            If Not _p1.HasValue OrElse Not _p2.HasValue Then Return "#VALUE!"
            Return CDbl(_p1.Value.Diff(_p2.Value))
        End Function
    End Class

    ''' <summary>PERIODOFFSET(period, n): the period n periods after (before, when negative) the given one.</summary>
    Public Class PERIODOFFSET_Imp
        Inherits SpreadImpBase
        Public Overrides Function Evaluate(args As Object()) As Object
            Dim _p = FiscalPeriod.Parse(Arg(args, 0))
            If Not _p.HasValue Then Return "#VALUE!"
            Return _p.Value.Add(CInt(ArgNum(args, 1))).Format()
        End Function
    End Class

    ''' <summary>MONTH2PERIOD(month, [year]): the fiscal period of a calendar month (1..12, or a date) of a year
    ''' (default the date's year, or this year).</summary>
    Public Class MONTH2PERIOD_Imp
        Inherits SpreadImpBase
        Public Overrides Function Evaluate(args As Object()) As Object
            Dim _v = Arg(args, 0)
            Dim _date As Date
            ' a number under 32 is a month (no one means a day of January 1900), one beyond 1..12 none
            If TypeOf _v Is Double AndAlso CDbl(_v) < 32 Then
                If CDbl(_v) < 1 OrElse CDbl(_v) > 12 Then Return "#VALUE!"
                _date = New Date(CInt(ArgNum(args, 1, Date.Today.Year)), CInt(_v), 1)
            Else
                Dim _d = SpreadArgs.ToDate(_v)
                If Not _d.HasValue Then Return "#VALUE!"
                _date = _d.Value
                If Arg(args, 1) IsNot Nothing Then _date = New Date(CInt(ArgNum(args, 1)), _date.Month, 1)
            End If
            Return FiscalPeriod.OfDate(_date).Format()
        End Function
    End Class

    ''' <summary>SPeriod(period, [format]): a period written in any accepted form (T, T-1, 5/2024, a date...) in a
    ''' format of YYYY, YY, PPP, PP, P (default PPP/YYYY).</summary>
    Public Class SPeriod_Imp
        Inherits SpreadImpBase
        Public Overrides Function Evaluate(args As Object()) As Object
            Dim _p = FiscalPeriod.Parse(Arg(args, 0))
            If Not _p.HasValue Then Return "#VALUE!"
            Return _p.Value.Format(ArgStr(args, 1))
        End Function
    End Class

    ''' <summary>IsPeriodClosed(period, [ledger]): whether the period is closed, that is not after the last closed
    ''' period in setting ClosedPeriod.&lt;ledger&gt; (or ClosedPeriod when the ledger has none).</summary>
    Public Class IsPeriodClosed_Imp
        Inherits SpreadImpBase
        Public Overrides Function Evaluate(args As Object()) As Object
            Dim _p = FiscalPeriod.Parse(Arg(args, 0))
            If Not _p.HasValue Then Return "#VALUE!"
            Dim _ledger = ArgStr(args, 1)
            Dim _closed = FiscalPeriod.Parse(SpreadArgs.Setting("ClosedPeriod." & _ledger, SpreadArgs.Setting("ClosedPeriod")))
            Return _closed.HasValue AndAlso _p.Value.Diff(_closed.Value) >= 0
        End Function
    End Class
#End Region

#Region "Fiscal periods of a date"
    ''' <summary>Base of the fiscal functions: the period of the optional argument (a period, or a date; default
    ''' today).</summary>
    Public MustInherit Class FiscalImpBase
        Inherits SpreadImpBase
        Friend Shared Function PeriodOf(args As Object()) As FiscalPeriod
            Dim _p = FiscalPeriod.Parse(Arg(args, 0))
            If Not _p.HasValue AndAlso Arg(args, 0) IsNot Nothing Then Throw New FormatException("Not a period: " & CStr(Arg(args, 0)))
            Return If(_p.HasValue, _p.Value, FiscalPeriod.OfDate(Date.Today))
        End Function
    End Class

    ''' <summary>FP([date]): the number (1..12) of the fiscal period holding the date.</summary>
    Public Class FP_Imp
        Inherits FiscalImpBase
        Public Overrides Function Evaluate(args As Object()) As Object
            Return CDbl(PeriodOf(args).Number)
        End Function
    End Class

    ''' <summary>PA([date]): the actual period, the one holding the date (PPP/YYYY).</summary>
    Public Class PA_Imp
        Inherits FiscalImpBase
        Public Overrides Function Evaluate(args As Object()) As Object
            Return PeriodOf(args).Format()
        End Function
    End Class

    ''' <summary>PH([date]): the head period, the first one of the fiscal year.</summary>
    Public Class PH_Imp
        Inherits FiscalImpBase
        Public Overrides Function Evaluate(args As Object()) As Object
            Return FiscalPeriod.Make(PeriodOf(args).Year, 1).Format()
        End Function
    End Class

    ''' <summary>PE([date]): the end period, the last one of the fiscal year.</summary>
    Public Class PE_Imp
        Inherits FiscalImpBase
        Public Overrides Function Evaluate(args As Object()) As Object
            Return FiscalPeriod.Make(PeriodOf(args).Year, 12).Format()
        End Function
    End Class

    ''' <summary>PN([date]): the next period.</summary>
    Public Class PN_Imp
        Inherits FiscalImpBase
        Public Overrides Function Evaluate(args As Object()) As Object
            Return PeriodOf(args).Add(1).Format()
        End Function
    End Class
#End Region

#Region "Fiscal quarters: Q + A (actual, holding the date) / H (head, first of the year) / E (end, last of the year) / N (next) + F (from) / T (to)"
    ''' <summary>Base of the quarter bounds: the first period of the chosen quarter; From gives its first day,
    ''' To the last day of its third period.</summary>
    Public MustInherit Class QuarterImpBase
        Inherits FiscalImpBase
        Friend MustOverride Function FirstPeriod(pPeriod As FiscalPeriod) As FiscalPeriod
        Protected Overridable ReadOnly Property IsTo As Boolean
            Get
                Return False
            End Get
        End Property
        Public Overrides Function Evaluate(args As Object()) As Object
            Dim _first = FirstPeriod(PeriodOf(args))
            Return DateText(If(IsTo, _first.Add(2).LastDate, _first.FirstDate))
        End Function
        Friend Shared Function QuarterStart(pPeriod As FiscalPeriod) As FiscalPeriod
            Return FiscalPeriod.Make(pPeriod.Year, (pPeriod.Quarter - 1) * 3 + 1)
        End Function
    End Class

    Public Class QAF_Imp
        Inherits QuarterImpBase
        Friend Overrides Function FirstPeriod(pPeriod As FiscalPeriod) As FiscalPeriod
            Return QuarterStart(pPeriod)
        End Function
    End Class
    Public Class QAT_Imp
        Inherits QAF_Imp
        Protected Overrides ReadOnly Property IsTo As Boolean = True
    End Class

    Public Class QHF_Imp
        Inherits QuarterImpBase
        Friend Overrides Function FirstPeriod(pPeriod As FiscalPeriod) As FiscalPeriod
            Return FiscalPeriod.Make(pPeriod.Year, 1)
        End Function
    End Class
    Public Class QHT_Imp
        Inherits QHF_Imp
        Protected Overrides ReadOnly Property IsTo As Boolean = True
    End Class

    Public Class QEF_Imp
        Inherits QuarterImpBase
        Friend Overrides Function FirstPeriod(pPeriod As FiscalPeriod) As FiscalPeriod
            Return FiscalPeriod.Make(pPeriod.Year, 10)
        End Function
    End Class
    Public Class QET_Imp
        Inherits QEF_Imp
        Protected Overrides ReadOnly Property IsTo As Boolean = True
    End Class

    Public Class QNF_Imp
        Inherits QuarterImpBase
        Friend Overrides Function FirstPeriod(pPeriod As FiscalPeriod) As FiscalPeriod
            Return QuarterStart(pPeriod).Add(3)
        End Function
    End Class
    Public Class QNT_Imp
        Inherits QNF_Imp
        Protected Overrides ReadOnly Property IsTo As Boolean = True
    End Class
#End Region

End Namespace
