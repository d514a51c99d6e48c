''' <summary>
''' Sets an OK dialog result only when the two password boxes hold identical text, and otherwise
''' reports a mismatch error.
''' </summary>
Public Class NewAuditFileDialog

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        ' verify password
        If PasswordTextBox1.Text.Equals(PasswordTextBox2.Text) Then
            DialogResult = DialogResult.OK
        Else
            UI.MsgBox.ShowError("Password retyped does not match.")
        End If
    End Sub

End Class
