' Stand-in for DevExpress.Utils.FlyoutPanel (addition): a panel taken out of its closed tool window is hidden, as the
' real flyout hides with its window, so the controls on it see themselves hidden (not shown) when it closes.
Namespace DevExpress.Utils
    Partial Public Class FlyoutPanel
        Protected Overrides Sub OnParentChanged(e As EventArgs)
            If Parent Is Nothing Then Visible = False
            MyBase.OnParentChanged(e)
        End Sub
    End Class
End Namespace
