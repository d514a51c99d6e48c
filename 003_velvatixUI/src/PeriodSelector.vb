' A modal dialog for choosing one period or a from..to range of periods, using a DevExpress range
' control whose client is a timeline SchedulerControl. SelectValue creates the dialog, seeds both
' periods from a default, puts the range selection on that period's month and shows the form.
' Dragging the selection raises RangeChanged, which writes the dates back into FromPeriod,
' ToPeriod and the two text boxes. OK (the button or F7) makes SelectValue return RetValue; any
' other close returns the caller's default. The left and right buttons stretch the scheduler's
' range bounds by a year.
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraScheduler
Imports velvatix.Helper

Public Class PeriodSelector
    Public FromPeriod As New Helper.SmartPeriod("T")
    Public ToPeriod As New Helper.SmartPeriod("T")

    Public Function RetValue() As String
        ' A range string "<<from..to" is built only when the periods are not Equal and the To text
        ' is non-empty; otherwise the result is just the From text.
        If (Not FromPeriod.Equals(ToPeriod)) AndAlso Not String.IsNullOrEmpty(ToPeriod.Text) Then
            Return String.Format("<<{0}..{1}", FromPeriod.Text, ToPeriod.Text)
        End If

        Return FromPeriod.Text
    End Function

    Private Sub PeriodSelector_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' With KeyPreview on, F7 confirms and Enter moves focus to the next control; other keys
        ' reach the text boxes.
        If e.KeyCode = Windows.Forms.Keys.F7 Then
            Me.DialogResult = Windows.Forms.DialogResult.OK
        ElseIf e.KeyCode = Windows.Forms.Keys.Enter Then
            Me.SelectNextControl(Me.ActiveControl, True, True, False, True)
        End If

    End Sub

    Dim schedule = New SchedulerControl

    Private Sub PeriodSelector_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' The periods are public fields, so a caller may set them to Nothing before Load runs;
        ' this replaces them with fresh instances.
        If FromPeriod Is Nothing Then FromPeriod = New Helper.SmartPeriod("T")
        If ToPeriod Is Nothing Then ToPeriod = New Helper.SmartPeriod("T")

        Me.KeyPreview = True

        'From http://www.devexpress.com/Support/Center/Question/Details/A2830
        ' Specify the range control client.
        ' Initialize the scales. 
        schedule.OptionsRangeControl.Scales.Clear()
        schedule.OptionsRangeControl.Scales.Add(New TimeScaleYear())
        schedule.OptionsRangeControl.Scales.Add(New CustomTimeScaleMonth())

        ' Hide the week, work week, gantt and month views.
        schedule.ActiveViewType = SchedulerViewType.Timeline
        schedule.DayView.Enabled = True
        schedule.MonthView.Enabled = False
        schedule.GanttView.Enabled = False
        schedule.WeekView.Enabled = False
        schedule.WorkWeekView.Enabled = False

        ' Specify the size of the main interval (month).
        schedule.TimelineView.GetBaseTimeScale().Width = 40

        ' Specify the range to be displayed in the range control.
        schedule.OptionsRangeControl.RangeMinimum = Today.AddMonths(-35)
        ' The range control spans from 35 months before today to 36 months after, about six years.
        schedule.OptionsRangeControl.RangeMaximum = Today.AddMonths(36)
        schedule.GoToDate(Today)

        ' The client is assigned only after the scales and views are set up, so the range control
        ' is built from that configuration.
        RangeControl1.Client = schedule
        RangeControl1.VisibleRangeScaleFactor = 1
        txtFrom.Focus()
    End Sub

    Public Class CustomTimeScaleMonth
        Inherits TimeScaleMonth

        ''' <summary>
        ''' Month captions show only the month number, so March is labelled 3.
        ''' </summary>
        Public Overrides Function FormatCaption(ByVal start As Date, ByVal [end] As Date) As String
            Return start.Month.ToString
        End Function
    End Class

    Shared Function SelectValue(Optional DefaultValue As String = "") As String
        Dim val = DefaultValue
        ' "!" or a blank default is replaced by "C" for seeding the dialog, but a cancel still
        ' returns the original DefaultValue, such as "!".
        If val = "!" OrElse String.IsNullOrWhiteSpace(DefaultValue) Then val = "C"
        Using dlg As New PeriodSelector
            dlg.FromPeriod.Text = val
            dlg.ToPeriod.Text = val
            ' Year comes first, padded to four digits, and Period is used as a two-digit month
            ' with the day fixed at 05; a Period of 3 gives month 03.
            dlg.RangeControl1.SelectedRange.Minimum = CDate(String.Format("{1:0000}-{0:00}-05", dlg.FromPeriod.Period, dlg.FromPeriod.Year))
            ' Minimum and maximum are the same date, so the dialog opens with a zero-width
            ' selection.
            dlg.RangeControl1.SelectedRange.Maximum = dlg.RangeControl1.SelectedRange.Minimum

            If dlg.ShowDialog = Windows.Forms.DialogResult.OK Then
                Return dlg.RetValue
            End If
        End Using
        Return DefaultValue
    End Function

    Private Sub PeriodSelector_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Shown
        With Me
            ' The size is set in Shown, after the designer layout: 100 pixels narrower than the
            ' screen's working area, then centred.
            .Width = My.Computer.Screen.WorkingArea.Width - 100
            .CenterToScreen()
        End With
    End Sub

    Private Sub RangeControl1_RangeChanged(sender As Object, range As RangeControlRangeEventArgs) Handles RangeControl1.RangeChanged
        FromPeriod.Text = CDate(RangeControl1.SelectedRange.Minimum).ToSunPeriod
        If RangeControl1.SelectedRange.Maximum IsNot Nothing Then
            ' When there is no maximum, ToPeriod keeps its previous value, yet both text boxes are
            ' still refreshed.
            ToPeriod.Text = CDate(RangeControl1.SelectedRange.Maximum).AddDays(-2).ToSunPeriod
        End If
        txtFrom.Text = FromPeriod.Text
        txtTo.Text = ToPeriod.Text
    End Sub

    Private Sub btnLeft_Click(sender As Object, e As EventArgs) Handles btnLeft.Click
        ' Each click moves the lower bound back another 12 months, with no limit.
        schedule.OptionsRangeControl.RangeMinimum = CDate(schedule.OptionsRangeControl.RangeMinimum).AddMonths(-12)
    End Sub

    Private Sub SimpleButton1_Click(sender As Object, e As EventArgs) Handles SimpleButton1.Click
        ' Each click moves the upper bound forward another 12 months, with no limit.
        schedule.OptionsRangeControl.RangeMaximum = CDate(schedule.OptionsRangeControl.RangeMaximum).AddMonths(12)
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub
End Class
