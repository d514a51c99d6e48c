''' <summary>Asks for a date (or a range of dates) in a small dialog; returns the text yyyy-MM-dd, empty when cancelled.</summary>
Public NotInheritable Class DateSelector
    ''' <summary>
    ''' Only the shared functions are meant for use, and the private constructor keeps instances
    ''' from being made.
    ''' </summary>
    Private Sub New()
    End Sub

    Public Shared Function SelectValue(defaultValue As String) As String
        Dim d As Date
        ' An empty or unparsable default falls back to today, so the calendar always opens on a
        ' real date.
        If Not Date.TryParse(defaultValue, d) Then d = Date.Today
        Using f As New Form With {.Text = SatResourceProxy.ResStr("Select date"), .FormBorderStyle = FormBorderStyle.FixedDialog, .StartPosition = FormStartPosition.CenterParent,
            .MinimizeBox = False, .MaximizeBox = False, .ShowInTaskbar = False}
            Dim cal As New MonthCalendar With {.MaxSelectionCount = 1, .Dock = DockStyle.Top}
            cal.SetDate(d)
            Dim ok As New Button With {.Text = "OK", .DialogResult = DialogResult.OK, .Dock = DockStyle.Bottom}
            f.Controls.Add(ok)
            f.Controls.Add(cal)
            ' The dialog cannot be resized, so it is sized to the calendar's preferred size plus
            ' the button's height to keep both fully visible.
            f.ClientSize = New Size(cal.PreferredSize.Width, cal.PreferredSize.Height + ok.Height)
            f.AcceptButton = ok
            ' Clicking a day closes the dialog as OK, so one click picks the date. The OK button
            ' confirms the date already selected.
            AddHandler cal.DateSelected, Sub() f.DialogResult = DialogResult.OK
            ' Closing the window any other way returns String.Empty, which callers treat as no
            ' choice.
            If f.ShowDialog(Form.ActiveForm) <> DialogResult.OK Then Return String.Empty
            ' The fixed pattern gives a four-digit year, then two-digit month and day, e.g. day 5
            ' of month 3 ends "-03-05".
            Return cal.SelectionStart.ToString("yyyy-MM-dd")
        End Using
    End Function

    ''' <summary>Asks for a range of dates; fromDate/toDate get yyyy-MM-dd texts. False when cancelled.</summary>
    Public Shared Function SelectValues(ByRef fromDate As String, ByRef toDate As String, prompt As String, defaultValue As String) As Boolean
        Dim d1 As Date, d2 As Date
        ' A Nothing fromDate uses defaultValue instead. An empty fromDate is still parsed, fails,
        ' and falls back to today.
        If Not Date.TryParse(If(fromDate, defaultValue), d1) Then d1 = Date.Today
        ' Without a parsable end, the range is the single day d1.
        If Not Date.TryParse(toDate, d2) Then d2 = d1
        Using f As New Form With {.Text = If(String.IsNullOrEmpty(prompt), SatResourceProxy.ResStr("Select dates"), prompt), .FormBorderStyle = FormBorderStyle.FixedDialog,
            .StartPosition = FormStartPosition.CenterParent, .MinimizeBox = False, .MaximizeBox = False, .ShowInTaskbar = False}
            ' Up to 366 days can be selected at once, so a whole year fits in one range.
            Dim cal As New MonthCalendar With {.MaxSelectionCount = 366, .Dock = DockStyle.Top}
            cal.SelectionRange = New SelectionRange(d1, d2)
            Dim ok As New Button With {.Text = "OK", .DialogResult = DialogResult.OK, .Dock = DockStyle.Bottom}
            f.Controls.Add(ok)
            f.Controls.Add(cal)
            f.ClientSize = New Size(cal.PreferredSize.Width, cal.PreferredSize.Height + ok.Height)
            f.AcceptButton = ok
            ' There is no DateSelected handler here, so a range needs the OK button. On cancel,
            ' fromDate and toDate keep the values they came in with.
            If f.ShowDialog(Form.ActiveForm) <> DialogResult.OK Then Return False
            fromDate = cal.SelectionStart.ToString("yyyy-MM-dd")
            toDate = cal.SelectionEnd.ToString("yyyy-MM-dd")
            Return True
        End Using
    End Function
End Class

''' <summary>Asks for a time of day; returns HH:mm:ss, empty when cancelled.</summary>
Public NotInheritable Class TimeSelector
    Private Sub New()
    End Sub

    Public Shared Function SelectValue(defaultValue As String) As String
        Dim t As Date
        If Not Date.TryParse(defaultValue, t) Then t = Date.Now
        Using f As New Form With {.Text = SatResourceProxy.ResStr("Select time"), .FormBorderStyle = FormBorderStyle.FixedDialog, .StartPosition = FormStartPosition.CenterParent,
            .MinimizeBox = False, .MaximizeBox = False, .ShowInTaskbar = False, .ClientSize = New Size(200, 64)}
            ' Only the time part of Value is returned, so the date part of t does not matter.
            Dim picker As New DateTimePicker With {.Format = DateTimePickerFormat.Time, .ShowUpDown = True, .Value = t, .Dock = DockStyle.Top}
            Dim ok As New Button With {.Text = "OK", .DialogResult = DialogResult.OK, .Dock = DockStyle.Bottom}
            f.Controls.Add(ok)
            f.Controls.Add(picker)
            f.AcceptButton = ok
            If f.ShowDialog(Form.ActiveForm) <> DialogResult.OK Then Return String.Empty
            ' The 24-hour pattern gives 14:05:00, not 2:05 PM.
            Return picker.Value.ToString("HH:mm:ss")
        End Using
    End Function
End Class
