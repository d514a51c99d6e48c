' Implements the waiting-panel service on top of the DevExpress default wait form. Wait always
' opens a new form. WaitMore reuses a form that is already visible by changing its caption and
' description. Done closes the form only if it is visible. The shared helpers can also be called
' without an instance.
Imports System.Windows.Forms
Imports DevExpress.XtraSplashScreen
Imports velvatix.Helper.UIServices
Imports velvatix.Helper.DataServices
Imports velvatix.BO
Public Class WaitingPanelService
    Implements IWaitingPanelService
    Public Sub Done() Implements IWaitingPanelService.Done
        CloseWaitPanel()
    End Sub

    Public Shared Sub CloseWaitPanel()
        ' With no default manager, no wait form has been shown, so there is nothing to close.
        If (SplashScreenManager.Default Is Nothing) Then Exit Sub

        If (SplashScreenManager.Default.IsSplashFormVisible) Then
            SplashScreenManager.CloseDefaultWaitForm()
        End If
    End Sub

    Public Sub Wait(pTitle As String, Msg As String) Implements IWaitingPanelService.Wait
        SplashScreenManager.ShowDefaultWaitForm(pTitle, Msg)
    End Sub
    Public Sub WaitMore(pTitle As String, Msg As String) Implements IWaitingPanelService.WaitMore
        ShowWaitPanel(pTitle, Msg)
    End Sub
    ''' <summary>
    ''' For example, Wait("Upload", "Start") followed by WaitMore("Upload", "50%") updates the text
    ''' on the open form instead of opening a second one.
    ''' </summary>
    Public Shared Sub ShowWaitPanel(pTitle As String, Msg As String)
        If (SplashScreenManager.Default Is Nothing) Then
            SplashScreenManager.ShowDefaultWaitForm(pTitle, Msg)
        Else
            If (SplashScreenManager.Default.IsSplashFormVisible) Then
                SplashScreenManager.Default.SetWaitFormCaption(pTitle)
                SplashScreenManager.Default.SetWaitFormDescription(Msg)
            Else
                SplashScreenManager.ShowDefaultWaitForm(pTitle, Msg)
            End If
        End If

    End Sub

End Class
