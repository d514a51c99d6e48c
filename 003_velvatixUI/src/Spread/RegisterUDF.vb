' Installs every custom spreadsheet function of the application into the workbook's global custom
' function collection. RegisterFunction creates one instance of each wrapper class and passes it
' to Reg. Reg adds the instance only when no function with the same name is already present, so
' the method can be called again for the same or another workbook without adding a second copy.
' Registration order matters only when two wrappers report the same name: the first one added
' stays, and later ones are skipped without notice.
Imports DevExpress.Spreadsheet
Namespace Spread

    Public Class RegisterUDF
        ''' <summary>
        ''' This has to run before formulas that use these names are calculated in the book. The
        ''' #Region blocks only group the calls and have no effect at run time.
        ''' </summary>
        Shared Sub RegisterFunction(ByVal book As IWorkbook)
            Reg(New SLookup(), book)

            ' setting
            Reg(New RunAs(), book)
            Reg(New DAG(), book)

            ' daycount
            Reg(New DayCount(), book)
            Reg(New WDayCount(), book)
            Reg(New HDayCount(), book)
            Reg(New ADayCount(), book)

#Region "code"
            Reg(New NextCode(), book)
            Reg(New NextSeqNo(), book)
            Reg(New Setting(), book)
#End Region

#Region "staff"
            Reg(New MyStaff(), book)
            Reg(New StaffOf(), book)
            Reg(New MyBoss(), book)
            Reg(New BossOf(), book)
            Reg(New MyWLO(), book)
#End Region

#Region "string"
            Reg(New PadLeft(), book)
            Reg(New PadRight(), book)
            Reg(New Cindex(), book)
#End Region

#Region "period"
            Reg(New PERIODDIFF(), book)
            Reg(New PERIODOFFSET(), book)
            Reg(New Conv2BA(), book)
            Reg(New SPeriod(), book)
            Reg(New MONTH2PERIOD, book)
            Reg(New IsPeriodClosed(), book)
#End Region

#Region "fiscal"
            Reg(New FP(), book)
            Reg(New PA(), book)
            Reg(New PH(), book)
            Reg(New PE(), book)
            Reg(New PN(), book)

            Reg(New QAF(), book)
            Reg(New QAT(), book)
            Reg(New QEF(), book)
            Reg(New QET(), book)
            Reg(New QHF(), book)
            Reg(New QHT(), book)
            Reg(New QNF(), book)
            Reg(New QNT(), book)

            Reg(New YEF(), book)
            Reg(New YH(), book)


            Reg(New SDate(), book)
            Reg(New STime(), book)
            Reg(New DateOffset(), book)
            Reg(New DayDiff(), book)
            Reg(New DayIntersect(), book)
            Reg(New WDayIntersect(), book)
            Reg(New SValue(), book)

            Reg(New TT_XLB_EB(), book)
            Reg(New Read_EN(), book)
            Reg(New Read_RU(), book)
            Reg(New Read_VN(), book)

#End Region

#Region "date function"
            Reg(New Week(), book)
            Reg(New WeekEnd(), book)
            Reg(New WeekStart(), book)
            Reg(New WDateOffset(), book)
            Reg(New IsWeekEnd(), book)
            Reg(New IsWorkingDay(), book)
            Reg(New IsHoliday(), book)
#End Region
            Reg(New SConv(), book)
        End Sub

        Private Shared Sub Reg(ByVal funct As DevExpress.Spreadsheet.Functions.ICustomFunction, ByVal book As IWorkbook)
            ' The lookup is by funct.Name, so an entry already registered under that name, even by
            ' another class, keeps its place and this instance is discarded.
            If Not book.GlobalCustomFunctions.Contains(funct.Name) Then
                book.GlobalCustomFunctions.Add(funct)
            End If
        End Sub
    End Class
End Namespace
