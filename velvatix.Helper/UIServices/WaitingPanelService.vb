Namespace UIServices

    ''' <summary>Shows a waiting panel with a title and a message while long work runs.</summary>
    Public Interface IWaitingPanelService
        Sub Wait(pTitle As String, Msg As String)
        Sub WaitMore(pTitle As String, Msg As String)
        Sub Done()
    End Interface

    ''' <summary>The registry of the waiting panel; without one, the calls do nothing.</summary>
    Public NotInheritable Class WaitingPanelService
        Private Shared _service As IWaitingPanelService

        Private Sub New()
        End Sub

        Public Shared Sub RegisterUIService(pService As IWaitingPanelService)
            _service = pService
        End Sub

        Public Shared Sub Wait(pTitle As String, Msg As String)
            If _service IsNot Nothing Then _service.Wait(pTitle, Msg)
        End Sub

        Public Shared Sub WaitMore(pTitle As String, Msg As String)
            If _service IsNot Nothing Then _service.WaitMore(pTitle, Msg)
        End Sub

        Public Shared Sub Done()
            If _service IsNot Nothing Then _service.Done()
        End Sub
    End Class

End Namespace
