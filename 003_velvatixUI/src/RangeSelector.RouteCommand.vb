Partial Public Class RangeSelector

    ''' <summary>Select takes the from/to texts and closes with OK; Exit closes with Cancel; Refresh shows the list again.</summary>
    Protected Overridable Sub RouteCommand(ByVal cmd As String)
        Select Case cmd
            Case "Select"
                _CodeFrom = txtFrom.Text
                _CodeTo = txtTo.Text
                DialogResult = DialogResult.OK
            Case "Exit"
                DialogResult = DialogResult.Cancel
            Case "Refresh"
                GridView1.RefreshData()
        End Select
    End Sub

End Class
