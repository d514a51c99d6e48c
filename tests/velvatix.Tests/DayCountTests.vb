Public Class DayCountTests
    Inherits SpreadTestBase

    <Fact>
    Public Sub DayCounts_CountCalendarWorkingAndHolidays()
        Calendar()
        Cells(New Date(2024, 12, 30), New Date(2025, 1, 5))
        AssertShown("=DayCount(""2024-12-30"",Z2)", "7",
                    "=WDayCount(Z1,Z2)", "5",
                    "=HDayCount(Z1,""2025-01-05"")", "1")
    End Sub
End Class
