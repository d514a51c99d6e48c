Imports DevExpress.Spreadsheet

''' <summary>The program's spreadsheet functions, typed in cells of a workbook on which RegisterUDF registered them.</summary>
Public Class SpreadFunctionTests
    Inherits SpreadTestBase

    <Fact>
    Public Sub DayCounts_CountCalendarWorkingAndHolidayDays_AndRangeOverlaps_AcrossAHolidayAndAYearEnd()
        ' The overlap of Dec 20–Jan 10 with Dec 30–Jan 31 is Dec 30–Jan 10, 12 days. It has 10
        ' working ones, because Sunday Jan 5 and the holiday drop out while Saturday Jan 4 counts.
        ' Ranges that do not meet give 0, not a negative number.
        Calendar()
        ' Z1, Z2 and Z3 get 2024-12-20, 2025-01-10 and the text 2025-01-31, so the functions must
        ' read ISO text as well as date cells.
        Cells(New Date(2024, 12, 20), New Date(2025, 1, 10), "2025-01-31")
        ' Counts include both end dates, so 2024-12-30 to 2025-01-03 is 5 days, 4 of them working
        ' once the 2025-01-01 holiday drops out, and 1 holiday. ADayCount over
        ' 2024-01-30..2024-03-31 is 61 actual days (1 + 29 + 31), and 60 with "U". DayDiff gives
        ' the second date minus the first, so 2024-12-20 − 2025-01-10 = −21.
        AssertShown("=DayCount(""2024-12-30"",""2025-01-03"")", "5",
                    "=WDayCount(""2024-12-30"",""2025-01-03"")", "4",
                    "=HDayCount(""2024-12-30"",""2025-01-03"")", "1",
                    "=ADayCount(""2024-01-30"",""2024-03-31"")", "61",
                    "=ADayCount(""2024-01-30"",""2024-03-31"",""U"")", "60",
                    "=ADayCount(""2024-02-29"",""2024-03-31"",2)", "31",
                    "=DayDiff(Z2,Z1)", "-21",
                    "=DayIntersect(Z1,Z2,""2024-12-30"",Z3)", "12",
                    "=WDayIntersect(Z1,Z2,""2024-12-30"",Z3)", "10",
                    "=DayIntersect(Z1,""2024-12-25"",""2024-12-30"",Z3)", "0")
    End Sub

    <Fact>
    Public Sub DateOffsets_AndWeekAndQuarterBounds_AcrossAHolidayAndAYearEnd()
        ' Without an FYStartMonth setting the quarter functions follow the calendar year. For
        ' 2025-01-15, QAF..QAT and QHF..QHT both give Jan 1–Mar 31 and QEF..QET give Oct 1–Dec 31.
        ' QNF..QNT of 2024-12-15 give the quarter after December's.
        Calendar()
        ' AssertShown types each formula into two cells, one for the check and one for the failure
        ' message, so A1 holds DateOffset(Z1,"1M") = 2025-01-15 and the last pair expects 31 days
        ' after Z1 = 2024-12-15.
        Cells(New Date(2024, 12, 15), New Date(2025, 1, 15))
        ' Offsets take days as a number or a text such as "+2W" or "1Y-1D": 2024-03-01 plus a year
        ' is 2025-03-01, less a day 2025-02-28. WDateOffset skips the holiday (2024-12-31 plus one
        ' is 2025-01-02) and counts the working Saturday (2025-01-06 back two is Jan 4, then Jan
        ' 3). Offset 0 from a holiday moves to the next working day.
        AssertShown("=DateOffset(Z1,""1M"")", "2025-01-15",
                    "=DateOffset(""2024-03-01"",""1Y-1D"")", "2025-02-28",
                    "=DateOffset(Z1,-2)", "2024-12-13",
                    "=DateOffset(Z1,""+2W"")", "2024-12-29",
                    "=WDateOffset(""2024-12-31"",1)", "2025-01-02",
                    "=WDateOffset(""2025-01-06"",-2)", "2025-01-03",
                    "=WDateOffset(""2025-01-01"",0)", "2025-01-02",
                    "=SDate(45658)", "2025-01-01",
                    "=SDate(Z2,""dd/MM/yyyy"")", "15/01/2025",
                    "=SDate(""never"")", "#VALUE!",
                    "=STime(""2026-12-15"",""M"")", "2026-12",
                    "=Week(""2024-12-30"")", "1",
                    "=Week(""2025-01-05"",1,0)", "2",
                    "=WeekStart(""2025-01-01"")", "2024-12-30",
                    "=WeekEnd(Z2)", "2025-01-19",
                    "=QAF(Z2)", "2025-01-01", "=QAT(Z2)", "2025-03-31",
                    "=QNF(Z1)", "2025-01-01", "=QNT(Z1)", "2025-03-31",
                    "=QHF(Z2)", "2025-01-01", "=QHT(Z2)", "2025-03-31",
                    "=QEF(Z2)", "2025-10-01", "=QET(Z2)", "2025-12-31",
                    "=DayDiff(Z1,A1)", "31")
    End Sub

    ''' <summary>
    ''' With the fiscal year from April, quarters shift too: QHT(2025-01-15) is 2024-06-30, the end
    ''' of the first quarter of the fiscal year begun in April 2024, and QNF is 2025-04-01.
    ''' </summary>
    <Fact>
    Public Sub Periods_CountShiftAndFormat_InAFiscalYearFromApril()
        ' 012/2024 is the closed period overall and 010/2024 the one for "GL", so 011/2024 counts
        ' as closed in general but still open for "GL".
        Settings("FYStartMonth|4", "ClosedPeriod|012/2024", "ClosedPeriod.GL|010/2024")
        ' Z2 holds the period as text, in the "PPP/YYYY" form the results use.
        Cells(New Date(2025, 1, 15), "011/2024")
        ' April is period 001 and a period's year is the year its fiscal year starts, so January
        ' 2025 is 010/2024 and May 2024 is 002/2024. There are 12 periods a year: 011/2024 to
        ' 002/2025 is 3 steps, the compact "2025002" gives −3 the other way round, and 012/2024
        ' plus one rolls over to 001/2025.
        AssertShown("=PERIODDIFF(Z2,""002/2025"")", "3",
                    "=PERIODDIFF(""2025002"",Z2)", "-3",
                    "=PERIODOFFSET(""012/2024"",1)", "001/2025",
                    "=PERIODOFFSET(Z2,-11)", "012/2023",
                    "=MONTH2PERIOD(5,2024)", "002/2024",
                    "=MONTH2PERIOD(Z1)", "010/2024",
                    "=SPeriod(""2024/5"",""PP.YY"")", "05.24",
                    "=IsPeriodClosed(Z2)", "TRUE",
                    "=IsPeriodClosed(Z2,""GL"")", "FALSE",
                    "=FP(Z1)", "10", "=PA(Z1)", "010/2024", "=PH(Z1)", "001/2024",
                    "=PE(Z1)", "012/2024", "=PN(""2025-03-10"")", "001/2025",
                    "=QHT(Z1)", "2024-06-30", "=QNF(Z1)", "2025-04-01")
    End Sub

    <Fact>
    Public Sub Staff_ListsStaffSuperiorsAndTheUser()
        ' E1 heads E2 (Anna, user ANNA), E3 and E4 report to E2, and E5 reports to E3. The user's
        ' direct staff are therefore E3,E4, and "ALL" follows the chain down to E5.
        Table("EMP", "EmplCode,EmpName,UserCode,Superior,WLO", "E1|Boss|BOSS||HN", "E2|Anna|ANNA|E1|HCM", "E3|Binh||E2|HCM", "E4|Chi||E2|HN", "E5|Dung||E3|HN")
        Table("WLO", "Code,Descriptn", "HN|Ha Noi office", "HCM|Ho Chi Minh office")
        Table("USR", "UserCode,DAG", "ANNA|SALES", "BOSS|ALL")
        ' Z1 holds E3, whose superior is E2.
        Cells("E3")
        ' The functions work from the current user ANNA, set by SpreadTestBase. DAG matches a
        ' given user code whatever its case, BossOf of the top employee is empty, and MyStaff's
        ' comma list feeds Cindex, whose third item is E5.
        AssertShown("=RunAs()", "ANNA", "=RunAs(""EmpName"")", "Anna",
                    "=DAG()", "SALES", "=DAG(""boss"")", "ALL",
                    "=MyStaff()", "E3,E4", "=MyStaff(""ALL"")", "E3,E4,E5",
                    "=StaffOf(""E1"")", "E2",
                    "=MyBoss()", "E1", "=BossOf(Z1)", "E2", "=BossOf(""E1"")", "",
                    "=MyWLO()", "HCM", "=MyWLO(""Descriptn"")", "Ho Chi Minh office",
                    "=Cindex(MyStaff(""ALL""),3)", "E5")
    End Sub

    <Fact>
    Public Sub SettingsLookupsNumberingAndConversions()
        Settings("BaseCurrency|VND", "Company|Velvatix")
        Table("CUR", "Code,Descriptn,Symbol", "USD|US dollar|$", "EUR|Euro|€")
        ' KG appears under both UNIT and COLOR, and SLookup("UNIT","KG") is expected to give
        ' Kilogram from the UNIT row. SLookup on CUR matches "usd" to USD whatever the case, and
        ' its third argument picks the column.
        Table("LOOKUP", "Category,Code,Descriptn", "UNIT|KG|Kilogram", "UNIT|PCS|Pieces", "COLOR|KG|Khaki green")
        ' NextCode joins Prefix with the next number padded to Length, so LastNo 41 gives
        ' INV-00042. A code with no SEQ row gives #N/A from NextCode but 1 from NextSeqNo.
        Table("SEQ", "Code,Prefix,LastNo,Length", "INV|INV-|41|5")
        Table("RATE", "CurCode,RateDate,Rate", "USD|2024-01-01|24000", "USD|2024-06-01|25000", "USD|2999-01-01|99999")
        ' Conv2BA(Z1,"USD") expects 100 × 25000, the 2024-06-01 rate, so neither the earlier rate
        ' nor the one dated 2999 is used. The base currency VND converts unchanged, and JPY, with
        ' no rate, gives #N/A.
        Cells(100, New Date(2025, 1, 4))
        ' SConv's "N" result multiplies to 25, so it is a number and not text. "P" turns
        ' 2024-05-20 into 005/2024 with no FYStartMonth set.
        AssertShown("=Setting(""Company"")", "Velvatix",
                    "=SLookup(""CUR"",""usd"")", "US dollar", "=SLookup(""CUR"",""EUR"",""Symbol"")", "€",
                    "=SLookup(""UNIT"",""KG"")", "Kilogram",
                    "=NextCode(""INV"")", "INV-00042", "=NextCode(""NONE"")", "#N/A",
                    "=NextSeqNo(""INV"",3)", "44", "=NextSeqNo(""NEW"")", "1",
                    "=Conv2BA(Z1,""USD"")", "2500000", "=Conv2BA(Z1,""VND"")", "100", "=Conv2BA(5,""JPY"")", "#N/A",
                    "=SConv(""12.5"",""N"")*2", "25", "=SConv(Z2,""D"")", "2025-01-04",
                    "=SConv(""2024-05-20"",""P"")", "005/2024", "=SConv(""yes"",""B"")", "TRUE", "=SConv(12,""T"")", "12")
    End Sub

    <Fact>
    Public Sub Text_PadsIndexesAndFormats()
        Table("CUR", "Code,Descriptn,Active", "USD|US dollar|Y", "EUR|Euro|N", "VND|Dong|Y")
        ' Cindex trims the spaces after commas and, given a text, returns its 1-based position
        ' whatever the case ("C" is 3); past the end it gives an empty text.
        Cells("x", New Date(2025, 1, 4), 1234.5)
        ' TT_XLB_EB fills the {Code}={Descriptn} pattern for each CUR row passing Active=Y and
        ' joins them with "; ". With only a table name and an empty separator it lists the codes
        ' in table order joined by ", ".
        AssertShown("=PadLeft(Z1,4,""*"")", "***x", "=PadRight(""AB"",4,""-"")", "AB--",
                    "=Cindex(""a, b, c"",2)", "b", "=Cindex(""a,b,c"",""C"")", "3", "=Cindex(""a,b"",5)", "",
                    "=SValue(Z3,""N2"")", "1,234.50", "=SValue(Z3,""N2"",""de-DE"")", "1.234,50",
                    "=SValue(Z2,""dd MMM yyyy"")", "04 Jan 2025",
                    "=TT_XLB_EB(""CUR|{Code}={Descriptn}"",""; "",""Active=Y"")", "USD=US dollar; VND=Dong",
                    "=TT_XLB_EB(""CUR"","""")", "USD, EUR, VND")
    End Sub

    <Fact>
    Public Sub AmountsInWords_InEnglishVietnameseAndRussian()
        Cells(1234.56)
        ' Noun forms follow the number: one dollar, five euros. Russian gives 21 рубль and 2000
        ' рублей with kopecks as two digits, and a unit given as three |-separated forms replaces
        ' the currency, 3 taking the second form. Vietnamese reads an empty hundreds place as
        ' "không trăm".
        AssertShown("=Read_EN(Z1,""USD"","""")", "One thousand two hundred thirty-four dollars and fifty-six cents",
                    "=Read_EN(1,""USD"","""")", "One dollar",
                    "=Read_EN(-5,""EUR"","""")", "Minus five euros",
                    "=Read_VN(1234000,""VND"","""")", "Một triệu hai trăm ba mươi tư nghìn đồng",
                    "=Read_VN(1005015,""VND"","""")", "Một triệu không trăm linh năm nghìn không trăm mười lăm đồng",
                    "=Read_VN(21.5,""USD"","""")", "Hai mươi mốt đô la Mỹ năm mươi xu",
                    "=Read_RU(21.05,""RUB"","""")", "Двадцать один рубль 05 копеек",
                    "=Read_RU(2000,""RUB"","""")", "Две тысячи рублей",
                    "=Read_RU(3,""штука|штуки|штук"","""")", "Три штуки")
    End Sub

    <Fact>
    Public Sub OptionalArgumentsAbsent_TakeTheirDefaults()
        Settings("FYStartMonth|4")
        ' The thread culture turns to de-DE after the base constructor set en-US, yet SValue with
        ' its culture argument left out is expected to show "1,234.5".
        Threading.Thread.CurrentThread.CurrentCulture = Globalization.CultureInfo.GetCultureInfo("de-DE")
        ' (DayOfWeek + 6) Mod 7 is the number of days since Monday: Sunday (0) gives 6, Monday (1)
        ' gives 0.
        Dim _today = Date.Today, _monday = _today.AddDays(-((_today.DayOfWeek + 6) Mod 7))
        ' DayCount with no end date runs to the end of the month, so 2024-02-10 to 2024-02-29 is
        ' 20 days; with no argument it is the whole current month. The expected value for "=FP()"
        ' maps January to (1+8) Mod 12 + 1 = 10 and April to 1.
        AssertShown("=DayCount()", Date.DaysInMonth(_today.Year, _today.Month).ToString(),
                    "=DayCount(""2024-02-10"")", "20",
                    "=YEF()", Iso(_monday), "=YH()", Iso(_monday.AddDays(6)),
                    "=FP()", ((_today.Month + 8) Mod 12 + 1).ToString(),
                    "=SPeriod(""2024/5"")", "005/2024",
                    "=SDate(""EOM"")", Iso(New Date(_today.Year, _today.Month, 1).AddMonths(1).AddDays(-1)),
                    "=PadLeft(""ab"",4)", "  ab", "=SValue(1234.5,""N1"",,""-"")", "1,234.5")
    End Sub

    <Fact>
    Public Sub ArgumentsGivenButUnreadable_ShowVALUE_InsteadOfTheirDefaults()
        Cells(New Date(2026, 3, 2))
        ' Each argument is present but unreadable (a word, 31 February, month 13), and each must
        ' show #VALUE! rather than fall back to the value used when the argument is absent.
        AssertShown("=WDayCount(""hello"",Z1)", "#VALUE!", "=IsWorkingDay(""31/02/2026"")", "#VALUE!",
                    "=FP(""hello"")", "#VALUE!", "=DateOffset(Z1,""abc"")", "#VALUE!", "=MONTH2PERIOD(13)", "#VALUE!")
    End Sub

    <Fact>
    Public Sub Results_YesNoStaysTrueFalse_AndNumericTextStaysText()
        Calendar()
        Table("SEQ", "Code,LastNo,Length", "ORD|41|5")
        ' Saturday 2025-01-04 stays a weekend day for IsWeekEnd while its CAL row makes it a
        ' working day for IsWorkingDay. The SEQ row has no Prefix, so NextCode gives only the
        ' padded 00042.
        AssertShown("=IsHoliday(""2025-01-01"")", "TRUE", "=IsWorkingDay(""2025-01-01"")", "FALSE",
                    "=IsWeekEnd(""2025-01-04"")", "TRUE", "=IsWorkingDay(""2025-01-04"")", "TRUE",
                    "=PadLeft(12,5,""0"")", "00012", "=NextCode(""ORD"")", "00042")
        ' Typed writes into the next free row, after the cells AssertShown filled; these checks
        ' look at the cell's Value and not its displayed text.
        Dim _yes = Typed("=IsHoliday(""2025-01-01"")").Value, _text = Typed("=PadLeft(12,5,""0"")").Value
        Assert.True(_yes.IsBoolean AndAlso _yes.BooleanValue)
        ' The padded number must stay text: as a number, 00012 would show as 12.
        Assert.True(_text.IsText)
        Assert.Equal("00012", _text.TextValue)
        ' Comparing with TRUE inside IF succeeds only if IsHoliday returns a real boolean and not
        ' the text "TRUE".
        Assert.Equal("TRUE", Shown("=IF(IsHoliday(""2025-01-01"")=TRUE,""TRUE"",""no"")"))
    End Sub
End Class
