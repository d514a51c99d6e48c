''' <summary>
''' The program's message boxes: errors (an exception or a text) and confirmations, formatted like the alerts
''' (String.Format with the given parameters).
''' </summary>
Public NotInheritable Class MsgBox
    Private Sub New()
    End Sub

    ''' <summary>Shows the exception's message (with its inner messages) and logs it.</summary>
    Public Shared Sub ShowError(ex As Exception)
        If ex Is Nothing Then Return
        Dim msg As String = ex.Message
        Dim inner = ex.InnerException
        While inner IsNot Nothing
            msg &= Environment.NewLine & inner.Message
            inner = inner.InnerException
        End While
        TextLogger.Log(ex)
        MessageBox.Show(msg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Sub

    Public Shared Sub ShowError(text As String, ParamArray params As Object())
        MessageBox.Show(FormatText(text, params), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Sub

    ''' <summary>Asks the user to confirm; OK or Cancel.</summary>
    Public Shared Function Confirm(text As String, ParamArray params As Object()) As DialogResult
        Return MessageBox.Show(FormatText(text, params), Application.ProductName, MessageBoxButtons.OKCancel, MessageBoxIcon.Question)
    End Function

    Private Shared Function FormatText(text As String, params As Object()) As String
        If params Is Nothing OrElse params.Length = 0 Then Return If(text, String.Empty)
        Try
            Return String.Format(text, params)
        Catch ex As FormatException
            Return text
        End Try
    End Function
End Class
