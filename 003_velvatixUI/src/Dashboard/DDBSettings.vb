' Shows settings for a DDB object in a panel hosted in a flyout panel. Both icon buttons close the
' flyout, and the public flag records whether the gadget settings were requested, so the host can
' read it after the popup hides.
Namespace Dashboard
Public Class DDBSettings
    Public _CallGadgetSettings As Boolean = False ' Show the gadget settings next

    Public Sub New(ByVal _ddb As velvatix.BO.Gadget.DDB)

        ' This call is required by the designer.
        InitializeComponent()

        ' Controls bound through this source read and write the given DDB object.
        DDBBindingSource.DataSource = _ddb

        DashboardSettingsLabel.Appearance.Image = Localization.ResImg_DX_Gray("page/parameters", 32)
        DashboardSettingsLabel.ImageAlignToText = DevExpress.XtraEditors.ImageAlignToText.LeftCenter

        btnGadgets.Image = Localization.ResImg_DX_Gray("other/Table", 16)
        ' Clearing the text leaves each button showing only its icon.
        btnGadgets.Text = String.Empty

        btnClose.Image = Localization.ResImg_DX_Gray("actions/apply", 16)
        btnClose.Text = String.Empty

        ' Add any initialization after the InitializeComponent() call.

    End Sub
    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnClose.Click

        _CallGadgetSettings = False
        ' If the direct parent is not a flyout panel, the click only sets the flag.
        Dim flyoutPanel As DevExpress.Utils.FlyoutPanel = TryCast(Parent, DevExpress.Utils.FlyoutPanel)
        If flyoutPanel IsNot Nothing Then
            flyoutPanel.HidePopup()
        End If

    End Sub
    Private Sub btnGadget_Click(sender As Object, e As EventArgs) Handles btnGadgets.Click

        _CallGadgetSettings = True
        Dim flyoutPanel As DevExpress.Utils.FlyoutPanel = TryCast(Parent, DevExpress.Utils.FlyoutPanel)
        If flyoutPanel IsNot Nothing Then
            flyoutPanel.HidePopup()
        End If

    End Sub
    Private Sub DDBSettings_VisibleChanged(sender As Object, e As EventArgs) Handles Me.VisibleChanged
        ' Clearing the flag on show stops an earlier Gadgets click from carrying over into the
        ' next opening.
        If Me.Visible Then Me._CallGadgetSettings = False
    End Sub
End Class
End Namespace
