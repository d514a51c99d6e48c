' Stand-in for DevExpress.XtraScheduler: a SchedulerControl that keeps its views and the time scales and date range
' (OptionsRangeControl) that a range control shows for it; scales give the period captions.
Namespace DevExpress.XtraScheduler

    Public Enum SchedulerViewType
        Day
        Week
        Month
        Timeline
        WorkWeek
        Gantt
    End Enum

    ''' <summary>A period step of a timeline (a year, a month) with its caption.</summary>
    Public MustInherit Class TimeScale
        Public Property Width As Integer = 50
        Public Property Enabled As Boolean = True
        Public Property Visible As Boolean = True
        ''' <summary>The start of the period holding the date.</summary>
        Public MustOverride Function Floor(d As Date) As Date
        ''' <summary>The start of the next period.</summary>
        Public MustOverride Function GetNextDate(d As Date) As Date
        Public Overridable Function FormatCaption(start As Date, [end] As Date) As String
            Return start.ToShortDateString()
        End Function
    End Class
    Public Class TimeScaleYear
        Inherits TimeScale
        Public Overrides Function Floor(d As Date) As Date
            Return New Date(d.Year, 1, 1)
        End Function
        Public Overrides Function GetNextDate(d As Date) As Date
            Return Floor(d).AddYears(1)
        End Function
        Public Overrides Function FormatCaption(start As Date, [end] As Date) As String
            Return start.Year.ToString()
        End Function
    End Class
    Public Class TimeScaleMonth
        Inherits TimeScale
        Public Overrides Function Floor(d As Date) As Date
            Return New Date(d.Year, d.Month, 1)
        End Function
        Public Overrides Function GetNextDate(d As Date) As Date
            Return Floor(d).AddMonths(1)
        End Function
        Public Overrides Function FormatCaption(start As Date, [end] As Date) As String
            Return start.ToString("MMM yyyy")
        End Function
    End Class
    Public Class TimeScaleDay
        Inherits TimeScale
        Public Overrides Function Floor(d As Date) As Date
            Return d.Date
        End Function
        Public Overrides Function GetNextDate(d As Date) As Date
            Return d.Date.AddDays(1)
        End Function
    End Class

    Public Class TimeScaleCollection
        Inherits List(Of TimeScale)
    End Class

    Public Class SchedulerOptionsRangeControl
        Public ReadOnly Property Scales As New TimeScaleCollection
        Public Property RangeMinimum As Date = Today.AddMonths(-1)
        Public Property RangeMaximum As Date = Today.AddMonths(1)
    End Class

    Public Class SchedulerViewBase
        Public Property Enabled As Boolean = True
    End Class
    Public Class TimelineView
        Inherits SchedulerViewBase
        Friend Owner As SchedulerControl
        ''' <summary>The finest enabled scale of the range control (the one a cell stands for).</summary>
        Public Function GetBaseTimeScale() As TimeScale
            Dim s = Owner.OptionsRangeControl.Scales
            If s.Count = 0 Then s.Add(New TimeScaleMonth)
            Return s.Last()
        End Function
    End Class

    Partial Public Class SchedulerControl
        Inherits Control

        Public Sub New()
            TimelineView = New TimelineView With {.Owner = Me}
        End Sub
        Public ReadOnly Property OptionsRangeControl As New SchedulerOptionsRangeControl
        Public Property ActiveViewType As SchedulerViewType = SchedulerViewType.Day
        Public ReadOnly Property DayView As New SchedulerViewBase
        Public ReadOnly Property WeekView As New SchedulerViewBase
        Public ReadOnly Property WorkWeekView As New SchedulerViewBase
        Public ReadOnly Property MonthView As New SchedulerViewBase
        Public ReadOnly Property GanttView As New SchedulerViewBase
        Public ReadOnly Property TimelineView As TimelineView
        Public Property Start As Date = Today

        Public Sub GoToDate(d As Date)
            Start = d
        End Sub
    End Class

End Namespace
