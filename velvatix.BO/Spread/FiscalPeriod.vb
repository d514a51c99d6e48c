Imports System.Globalization
Imports System.Text.RegularExpressions

Namespace BO

    ''' <summary>
    ''' A monthly fiscal period: 12 periods a year, the fiscal year starting in month FYStartMonth (setting, default 1)
    ''' and named by the calendar year it starts in. Written as PPP/YYYY like SmartPeriod (e.g. 005/2024); read also
    ''' as YYYYPPP, YYYY/PPP, YYYYPP, T / C (current), P (previous), N (next), T+n / T-n, or any date.
    ''' </summary>
    Friend Structure FiscalPeriod
        ''' <summary>
        ''' The fiscal year, named by the calendar year in which it starts; with FYStartMonth 4,
        ''' February 2024 belongs to year 2023.
        ''' </summary>
        Friend Year As Integer
        ''' <summary>
        ''' The period within the fiscal year; Make and OfDate always give a value from 1 to 12.
        ''' </summary>
        Friend Number As Integer

        Friend Shared Function StartMonth() As Integer
            Dim _m As Integer
            ' The setting is read on each call, so a change takes effect at once; a value that is
            ' not a whole number from 1 to 12 falls back to 1.
            If Integer.TryParse(SpreadArgs.Setting("FYStartMonth", "1"), _m) AndAlso _m >= 1 AndAlso _m <= 12 Then Return _m
            Return 1
        End Function

        Friend Shared Function Make(pYear As Integer, pNumber As Integer) As FiscalPeriod
            ' Year and period are folded into one running month index, so a Number outside 1..12
            ' rolls over: Make(2024, 13) gives 001/2025, and Make(2024, 0) gives index 24287,
            ' which is year 2023, period 12.
            Dim _index = pYear * 12 + pNumber - 1
            ' The division is floating, so Floor also rounds negative indexes down; adding 12
            ' before the second Mod keeps a negative remainder in range.
            Return New FiscalPeriod With {.Year = CInt(Math.Floor(_index / 12)), .Number = ((_index Mod 12) + 12) Mod 12 + 1}
        End Function

        Friend Shared Function OfDate(pDate As Date) As FiscalPeriod
            Dim _start = StartMonth()
            ' With start month 4, the date 15 Feb 2024 gives year 2023 and period (2 - 4 + 12) Mod
            ' 12 + 1 = 11.
            Return New FiscalPeriod With {.Year = If(pDate.Month >= _start, pDate.Year, pDate.Year - 1), .Number = (pDate.Month - _start + 12) Mod 12 + 1}
        End Function

        ''' <summary>The period a value names (see the class); Nothing when it names none.</summary>
        Friend Shared Function Parse(pValue As Object) As FiscalPeriod?
            If pValue Is Nothing Then Return Nothing
            If TypeOf pValue Is Double Then
                Dim _v = CDbl(pValue)
                ' A number with 7 digits is YYYYPPP (2024005 gives 005/2024) and one with 6 digits
                ' is YYYYPP (202405 gives 005/2024).
                If _v >= 1000000 AndAlso _v < 10000000 Then Return Make(CInt(Math.Floor(_v / 1000)), CInt(_v Mod 1000))
                If _v >= 100000 AndAlso _v < 1000000 Then Return Make(CInt(Math.Floor(_v / 100)), CInt(_v Mod 100))
                ' Any other number is taken as an OLE Automation date serial.
                Return OfDate(Date.FromOADate(_v))
            End If
            If TypeOf pValue Is Date Then Return OfDate(CDate(pValue))
            Dim _s = CStr(pValue).Trim()
            Dim _m = Regex.Match(_s, "^[TC.]\s*([+-]\s*\d+)?$|^([PN])$", RegexOptions.IgnoreCase)
            ' An explicit offset wins; otherwise P gives -1, N gives 1, and T, C or "." gives 0.
            If _m.Success Then Return OfDate(Date.Today).Add(If(_m.Groups(1).Success, CInt(_m.Groups(1).Value.Replace(" ", "")), If(_m.Groups(2).Value.ToUpperInvariant() = "P", -1, If(_m.Groups(2).Success, 1, 0))))
            ' The 7-digit alternative is tried first, so "2024005" is read as period 005 and not
            ' as period 00.
            _m = Regex.Match(_s, "^(\d{4})(\d{3})$|^(\d{4})(\d{2})$")
            If _m.Success Then Return If(_m.Groups(1).Success, Make(CInt(_m.Groups(1).Value), CInt(_m.Groups(2).Value)), Make(CInt(_m.Groups(3).Value), CInt(_m.Groups(4).Value)))
            _m = Regex.Match(_s, "^(\d{1,3})\s*[/.\-]\s*(\d{4})$")
            ' Periods above 12 roll over through Make, so "13/2024" gives 001/2025.
            If _m.Success Then Return Make(CInt(_m.Groups(2).Value), CInt(_m.Groups(1).Value))
            _m = Regex.Match(_s, "^(\d{4})\s*[/.\-]\s*(\d{1,3})$")
            If _m.Success Then Return Make(CInt(_m.Groups(1).Value), CInt(_m.Groups(2).Value))
            ' As a last resort, the text is read as a date.
            Dim _d = SpreadArgs.ToDate(_s)
            If _d.HasValue Then Return OfDate(_d.Value)
            Return Nothing
        End Function

        Friend Function Add(pPeriods As Integer) As FiscalPeriod
            Return Make(Year, Number + pPeriods)
        End Function

        ''' <summary>Periods from this one to pOther (negative when pOther is earlier).</summary>
        Friend Function Diff(pOther As FiscalPeriod) As Integer
            ' Both periods become running month counts; from 011/2023 to 002/2024 the result is 3.
            Return (pOther.Year * 12 + pOther.Number) - (Year * 12 + Number)
        End Function

        Friend ReadOnly Property FirstDate As Date
            Get
                ' With start month 4, period 011/2023 gives 1 Apr 2023 plus 10 months, which is 1
                ' Feb 2024.
                Return New Date(Year, StartMonth(), 1).AddMonths(Number - 1)
            End Get
        End Property

        Friend ReadOnly Property LastDate As Date
            Get
                Return FirstDate.AddMonths(1).AddDays(-1)
            End Get
        End Property

        ''' <summary>The fiscal quarter (1..4).</summary>
        Friend ReadOnly Property Quarter As Integer
            Get
                ' Periods 1-3 are quarter 1 and periods 10-12 are quarter 4.
                Return (Number - 1) \ 3 + 1
            End Get
        End Property

        ''' <summary>The code in a format of YYYY, YY, PPP, PP, P (default PPP/YYYY).</summary>
        Friend Function Format(Optional pFormat As String = "") As String
            If String.IsNullOrEmpty(pFormat) Then pFormat = "PPP/YYYY"
            ' The values are copied into locals because a lambda inside a Structure cannot refer
            ' to Me or its fields.
            Dim _year = Year, _number = Number
            ' Longer tokens come first in the alternation, so YYYY wins over YY; "PP-YY" on
            ' 005/2024 gives "05-24".
            Return Regex.Replace(pFormat, "YYYY|YY|PPP|PP|P", Function(m)
                                                                Select Case m.Value
                                                                    Case "YYYY" : Return _year.ToString("0000")
                                                                    Case "YY" : Return (_year Mod 100).ToString("00")
                                                                    Case "PPP" : Return _number.ToString("000")
                                                                    Case "PP" : Return _number.ToString("00")
                                                                    Case Else : Return _number.ToString(CultureInfo.InvariantCulture)
                                                                End Select
                                                            End Function)
        End Function

        Public Overrides Function ToString() As String
            Return Format()
        End Function
    End Structure

End Namespace
