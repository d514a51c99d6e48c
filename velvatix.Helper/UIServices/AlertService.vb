Namespace UIServices

    ''' <summary>Shows messages and errors to the user; the program registers the form that does it.</summary>
    Public Interface IAlertService
        Sub Alert(pFormatString As String, ParamArray params() As Object)
        Sub QuickAlert(pFormatString As String, ParamArray params() As Object)
        Sub ShowError(ex As Exception)
    End Interface

    ''' <summary>The registry of the alert service; without one, errors go to a message box.</summary>
    Public NotInheritable Class AlertService
        Private Shared _service As IAlertService

        Private Sub New()
        End Sub

        Public Shared Sub RegisterUIService(pService As IAlertService)
            _service = pService
        End Sub

        Public Shared Sub Alert(pFormatString As String, ParamArray params() As Object)
            If _service IsNot Nothing Then _service.Alert(pFormatString, params)
        End Sub

        Public Shared Sub QuickAlert(pFormatString As String, ParamArray params() As Object)
            If _service IsNot Nothing Then _service.QuickAlert(pFormatString, params)
        End Sub

        Public Shared Sub ShowError(ex As Exception)
            If _service IsNot Nothing Then
                _service.ShowError(ex)
            Else
                MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        End Sub
    End Class

End Namespace
