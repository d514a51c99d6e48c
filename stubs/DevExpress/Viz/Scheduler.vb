' Stand-in for DevExpress.XtraScheduler: a SchedulerControl keeps its views and, as a range control's client, shows the
' periods of its time scales (OptionsRangeControl) between RangeMinimum and RangeMaximum; selections snap to periods.
Imports DevExpress.XtraEditors
Namespace DevExpress.XtraScheduler

    Public Enum SchedulerViewType
        Day
        Week
        Month
        Timeline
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

    Public Class TimeScaleCollection
        Inherits List(Of TimeScale)
    End Class

    Public Class SchedulerOptionsRangeControl
        Friend Owner As SchedulerControl
        Private _min As Date = Today.AddMonths(-1), _max As Date = Today.AddMonths(1)
        Public ReadOnly Property Scales As New TimeScaleCollection
        Public Property RangeMinimum As Date
            Get
                Return _min
            End Get
            Set(value As Date)
                _min = value
                Owner?.RangeControl?.Invalidate()
            End Set
        End Property
        Public Property RangeMaximum As Date
            Get
                Return _max
            End Get
            Set(value As Date)
                _max = value
                Owner?.RangeControl?.Invalidate()
            End Set
        End Property
    End Class

    Public Class SchedulerViewBase
        Public Property Enabled As Boolean = True
    End Class
    Public Class TimelineView
        Inherits SchedulerViewBase
        Friend Owner As SchedulerControl
        ''' <summary>The finest enabled scale of the range control (the one a cell stands for).</summary>
        Public Function GetBaseTimeScale() As TimeScale
            ' In this stub the base scale is the last entry of OptionsRangeControl.Scales,
            ' whatever its Enabled or Visible flags, and an empty collection gets a TimeScaleMonth
            ' added to it permanently as a side effect of this read. The DevExpress TimelineView
            ' takes its base scale from the view's own Scales collection and does not add to the
            ' range control's scales.
            Dim s = Owner.OptionsRangeControl.Scales
            If s.Count = 0 Then s.Add(New TimeScaleMonth)
            Return s.Last()
        End Function
    End Class

    Partial Public Class SchedulerControl
        Inherits Control
        Implements IRangeControlClient

        Friend RangeControl As IRangeControl
        Public Sub New()
            TimelineView = New TimelineView With {.Owner = Me}
            OptionsRangeControl = New SchedulerOptionsRangeControl With {.Owner = Me}
        End Sub
        Public ReadOnly Property OptionsRangeControl As SchedulerOptionsRangeControl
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

#Region "Range control client: values are dates, normalised over RangeMinimum..RangeMaximum"
        Private ReadOnly Property Span As Double
            Get
                Return Math.Max(1, (OptionsRangeControl.RangeMaximum - OptionsRangeControl.RangeMinimum).Ticks)
            End Get
        End Property
        ''' <summary>The start dates of the periods of a scale inside the range (and the end of the last one).</summary>
        Private Function Periods(sc As TimeScale) As List(Of Date)
            Dim l As New List(Of Date), d = sc.Floor(OptionsRangeControl.RangeMinimum)
            While d < OptionsRangeControl.RangeMaximum AndAlso l.Count < 10000
                l.Add(d) : d = sc.GetNextDate(d)
            End While
            l.Add(d)
            Return l
        End Function
        ''' <summary>The date at a normalised position, rounded to the nearest start of a base-scale period.</summary>
        Public Function GetValue(normalizedValue As Double) As Object Implements IRangeControlClient.GetValue
            Dim d = OptionsRangeControl.RangeMinimum.AddTicks(CLng(Math.Max(0, Math.Min(1, normalizedValue)) * Span))
            Dim sc = TimelineView.GetBaseTimeScale(), a = sc.Floor(d), b = sc.GetNextDate(a)
            Return If((d - a) < (b - d), a, b)
        End Function
        Public Function GetNormalizedValue(value As Object) As Double Implements IRangeControlClient.GetNormalizedValue
            If TypeOf value Is Date Then Return Math.Max(0, Math.Min(1, (CDate(value) - OptionsRangeControl.RangeMinimum).Ticks / Span))
            Return If(IsNumeric(value), Math.Max(0, Math.Min(1, CDbl(value))), 0)
        End Function
        Public Function ValueToString(normalizedValue As Double) As String Implements IRangeControlClient.ValueToString
            Dim d = CDate(GetValue(normalizedValue)), sc = TimelineView.GetBaseTimeScale()
            Return sc.FormatCaption(d, sc.GetNextDate(d))
        End Function
        ''' <summary>One band per scale (years above months): a line at each period start and its caption.</summary>
        Public Sub DrawContent(e As RangeControlPaintEventArgs) Implements IRangeControlClient.DrawContent
            Dim scales = OptionsRangeControl.Scales.Where(Function(x) x.Visible).ToList()
            If scales.Count = 0 Then scales.Add(TimelineView.GetBaseTimeScale())
            Dim h = e.ContentBounds.Height \ scales.Count
            For i = 0 To scales.Count - 1
                Dim p = Periods(scales(i)), y = e.ContentBounds.Y + i * h
                For k = 0 To p.Count - 2
                    Dim x1 = e.CalcX(GetNormalizedValue(p(k))), x2 = e.CalcX(GetNormalizedValue(p(k + 1)))
                    e.Graphics.DrawLine(SystemPens.ControlDark, x1, y, x1, y + h)
                    TextRenderer.DrawText(e.Graphics, scales(i).FormatCaption(p(k), p(k + 1)), Font, New Rectangle(x1, y, Math.Max(0, x2 - x1), h), ForeColor,
                                          TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter Or TextFormatFlags.EndEllipsis)
                Next
                e.Graphics.DrawLine(SystemPens.ControlDark, e.ContentBounds.X, y + h - 1, e.ContentBounds.Right, y + h - 1)
            Next
        End Sub
        Public Function GetRuler(e As RulerInfoArgs) As List(Of Object) Implements IRangeControlClient.GetRuler
            Return Periods(TimelineView.GetBaseTimeScale()).Cast(Of Object).ToList()
        End Function
        Public Function RulerToString(index As Integer) As String Implements IRangeControlClient.RulerToString
            Dim p = Periods(TimelineView.GetBaseTimeScale())
            Return If(index >= 0 AndAlso index < p.Count - 1, TimelineView.GetBaseTimeScale().FormatCaption(p(index), p(index + 1)), "")
        End Function
        Public ReadOnly Property RulerDelta As Object Implements IRangeControlClient.RulerDelta
            Get
                Return 1
            End Get
        End Property
        Public ReadOnly Property NormalizedRulerDelta As Double Implements IRangeControlClient.NormalizedRulerDelta
            Get
                Return 1 / Math.Max(1, Periods(TimelineView.GetBaseTimeScale()).Count - 1)
            End Get
        End Property
        Public ReadOnly Property IsValid As Boolean Implements IRangeControlClient.IsValid
            Get
                Return OptionsRangeControl.RangeMaximum > OptionsRangeControl.RangeMinimum
            End Get
        End Property
        Public ReadOnly Property InvalidText As String Implements IRangeControlClient.InvalidText
            Get
                Return "The range maximum is not after the range minimum."
            End Get
        End Property
        Public Event RangeChanged As ClientRangeChangedEventHandler Implements IRangeControlClient.RangeChanged
        Public Sub OnRangeChanged(rangeMinimum As Object, rangeMaximum As Object) Implements IRangeControlClient.OnRangeChanged
            If TypeOf rangeMinimum Is Date Then GoToDate(CDate(rangeMinimum))
        End Sub
        Public Sub OnRangeControlChanged(rangeControl As IRangeControl) Implements IRangeControlClient.OnRangeControlChanged
            Me.RangeControl = rangeControl
        End Sub
        Public Function IsValidType(type As Type) As Boolean Implements IRangeControlClient.IsValidType
            Return type Is GetType(Date)
        End Function
        Public Function GetOptions() As Object Implements IRangeControlClient.GetOptions
            Return OptionsRangeControl
        End Function
        Public Function SupportOrientation(orientation As Orientation) As Boolean Implements IRangeControlClient.SupportOrientation
            Return orientation = Orientation.Horizontal
        End Function
        Public Function DrawRuler(e As RangeControlPaintEventArgs) As Boolean Implements IRangeControlClient.DrawRuler
            Return False
        End Function
        Public ReadOnly Property IsCustomRuler As Boolean Implements IRangeControlClient.IsCustomRuler
            Get
                Return True
            End Get
        End Property
        Public ReadOnly Property RangeBoxTopIndent As Integer Implements IRangeControlClient.RangeBoxTopIndent
            Get
                Return 0
            End Get
        End Property
        Public ReadOnly Property RangeBoxBottomIndent As Integer Implements IRangeControlClient.RangeBoxBottomIndent
            Get
                Return 0
            End Get
        End Property
        Public Function ValidateScale(newScale As Double) As Double Implements IRangeControlClient.ValidateScale
            Return newScale
        End Function
        Public Sub UpdateHotInfo(hitInfo As RangeControlHitInfo) Implements IRangeControlClient.UpdateHotInfo
        End Sub
        Public Sub UpdatePressedInfo(hitInfo As RangeControlHitInfo) Implements IRangeControlClient.UpdatePressedInfo
        End Sub
        Public Sub OnClick(hitInfo As RangeControlHitInfo) Implements IRangeControlClient.OnClick
        End Sub
        Public Sub ValidateRange(info As NormalizedRangeInfo) Implements IRangeControlClient.ValidateRange
        End Sub
        Public Sub OnResize() Implements IRangeControlClient.OnResize
        End Sub
        Public Sub Calculate(contentRect As Rectangle) Implements IRangeControlClient.Calculate
        End Sub
#End Region
    End Class

End Namespace
