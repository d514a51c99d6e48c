''' <summary>
''' Asks the user for the parameters of a user-defined command: one text box per parameter of the given dictionary
''' (keys as captions, values as defaults), or when none is given per placeholder P0..P10 of the command's CmdText.
''' On OK, dic holds the entered values.
''' </summary>
Public Class CmdParameterDlg
    Inherits Form

    Public dic As Dictionary(Of String, String)
    Private ReadOnly _boxes As New Dictionary(Of String, TextBox)

    Public Sub New(info As Object, params As Dictionary(Of String, String))
        dic = If(params Is Nothing, New Dictionary(Of String, String), New Dictionary(Of String, String)(params))
        ' None given: the command's own parameters, the placeholders P0..P10 of its CmdText.
        If dic.Count = 0 AndAlso info IsNot Nothing Then
            For Each m As System.Text.RegularExpressions.Match In System.Text.RegularExpressions.Regex.Matches(Convert.ToString(CallByName(info, "CmdText", CallType.Get)), "P10|P[0-9]")
                dic(m.Value) = String.Empty
            Next
        End If
        Text = Convert.ToString(If(info Is Nothing, "", CallByName(info, "Descriptn", CallType.Get)))
        StartPosition = FormStartPosition.CenterParent
        FormBorderStyle = FormBorderStyle.FixedDialog
        MinimizeBox = False
        MaximizeBox = False
        ShowInTaskbar = False
        Dim table As New TableLayoutPanel With {.Dock = DockStyle.Fill, .ColumnCount = 2, .AutoSize = True, .Padding = New Padding(8)}
        For Each k In dic.Keys
            table.Controls.Add(New Label With {.Text = SatResourceProxy.ResStr(k), .AutoSize = True, .Anchor = AnchorStyles.Left})
            Dim tb As New TextBox With {.Text = dic(k), .Width = 240}
            _boxes(k) = tb
            table.Controls.Add(tb)
        Next
        Dim bar As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .FlowDirection = FlowDirection.RightToLeft, .Height = 36}
        Dim cancel As New Button With {.Text = SatResourceProxy.ResStr("Cancel"), .DialogResult = DialogResult.Cancel}
        Dim ok As New Button With {.Text = SatResourceProxy.ResStr("OK"), .DialogResult = DialogResult.OK}
        bar.Controls.Add(cancel)
        bar.Controls.Add(ok)
        AcceptButton = ok
        CancelButton = cancel
        Controls.Add(table)
        Controls.Add(bar)
        ClientSize = New Size(400, Math.Max(80, 40 + 30 * dic.Count + 36))
    End Sub

    Protected Overrides Sub OnFormClosing(e As FormClosingEventArgs)
        If DialogResult = DialogResult.OK Then
            For Each kv In _boxes
                dic(kv.Key) = kv.Value.Text
            Next
        End If
        MyBase.OnFormClosing(e)
    End Sub
End Class
