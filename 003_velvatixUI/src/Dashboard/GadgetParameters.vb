' Shows a dashboard's gadgets in a vertical grid inside a flyout popup, as one of the IPopupPart
' views. The constructor copies the gadget list and the dashboard title once. Load then binds that
' list to the grid and sets the caption from the stored title. Pressing Escape or clicking the
' button panel closes the popup through its FlyoutPanel parent.
Imports velvatix.Helper
Imports DevExpress.XtraNavBar
Imports DevExpress.XtraBars.Docking2010
Imports DevExpress.XtraEditors.ButtonPanel


Namespace Dashboard
Public Class GadgetParameters
    Implements IPopupPart

    ''' <summary>
    ''' Filled once in the constructor; entries that are not UCGadget are added as Nothing, because
    ''' TryCast yields Nothing rather than throwing.
    ''' </summary>
    Dim _gadgets As New List(Of UCGadget)
    Dim _DDBTitle As String = String.Empty

    Public Sub New(ByVal dashboard As DDBUC)
        InitializeComponent()

        Dim ucg As UCGadget
        For Each g In dashboard.MyGadgets()
            ucg = TryCast(g, UCGadget)
            _gadgets.Add(ucg)
        Next
        _DDBTitle = dashboard.PartTitle

    End Sub

    ''' <summary>
    ''' Reacts to KeyDown despite its name, and does nothing when the direct parent is not a
    ''' FlyoutPanel.
    ''' </summary>
    Private Sub GadgetParameters_KeyPress(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            Dim par = TryCast(Parent, DevExpress.Utils.FlyoutPanel)
            If par IsNot Nothing Then par.HidePopup()
        End If
    End Sub
    Private Sub GadgetParameters_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        VGridControl1.DataSource = _gadgets

        VGridControl1.OptionsLayout.StoreAppearance = True
        WindowsUIButtonPanel1.Buttons(0).Properties.Image = Localization.ResImg_DX_Gray("edit/remove", 32)
        CaptionLabel.Text = Caption
    End Sub

    Public ReadOnly Property Caption As String Implements IPopupPart.Caption
        Get
            ' The title is captured at construction, so a later rename of the dashboard does not
            ' change this caption.
            Return String.Format(ResStr("Gadgets of {0}"), _DDBTitle)
        End Get
    End Property

    Public Sub SetFocus() Implements IPopupPart.SetFocus
        VGridControl1.Focus()
    End Sub

    Private Sub WindowsUIButtonPanel1_ButtonClick(sender As Object, e As ButtonEventArgs) Handles WindowsUIButtonPanel1.ButtonClick
        Dim flyout As DevExpress.Utils.FlyoutPanel = TryCast(Me.Parent, DevExpress.Utils.FlyoutPanel)
        If flyout IsNot Nothing Then
            flyout.HidePopup()
        End If
    End Sub
    Public ReadOnly Property ReturnUrlCommand As String Implements IPopupPart.ReturnUrlCommand
        Get
            Return String.Empty
        End Get
    End Property
End Class
End Namespace
