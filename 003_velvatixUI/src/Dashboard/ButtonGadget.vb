' Shows a dashboard gadget made of one flat button, whose caption may embed boxed variables filled
' from the gadget dictionary, and whose click runs the gadget's select command. Settings
' round-trip through XML. SaveSettingsToXML extends the base element with the caption template,
' appearance, tooltips, image and image position. RestoreSettingFromXML applies them after the
' base class has parsed them into _settings. LoadGadget reads stored settings only when none are
' held yet, then refreshes the caption and applies the border.
Imports DevExpress.Utils
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Controls
Imports velvatix.Helper
Imports velvatix.UI.Extensions

Namespace Dashboard
Public Class ButtonGadget
    ''' <summary>
    ''' Raw caption template; the visible text is derived from it on each RefreshGadget, so changing
    ''' this field alone leaves the button unchanged until a refresh.
    ''' </summary>
    Friend _buttonText As String = "Button"

    Sub New(id As String)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' A blank id marks a new gadget, which takes the hash of a fresh GUID as its id; that hash
        ' is an Int32 and can be negative, so Name may read like "G-1234".
        If String.IsNullOrWhiteSpace(id) Then
            _gadgetID = System.Guid.NewGuid.GetHashCode
            _isNew = True
        Else
            _gadgetID = id
            _isNew = False
        End If
        Name = $"G{_gadgetID}"


        SimpleButton1.ButtonStyle = BorderStyles.UltraFlat
        BorderStyle = BorderStyle.None
    End Sub

    Public Overrides Sub LoadGadget()
        ' Stored settings are read only when none are held, so settings already restored are not
        ' overwritten.
        If _settings Is Nothing Then ReadGadgetSettingFromRFMSC(GadgetID)
        RefreshGadget()
        GadgetRootPanel.BorderStyle = _borderStyle
    End Sub

    Public Overrides Sub RefreshGadget()
        MyBase.RefreshGadget()
        ' Substitution runs only when the template holds boxed variables; otherwise the template
        ' is shown verbatim.
        Dim lst = _buttonText.GetBoxedVariables(False)
        If lst.Count > 0 Then
            Dim s = _buttonText
            SimpleButton1.Text = s.DecorateWithDictionary(GetGadgetDictionary, False, "")
        Else
            SimpleButton1.Text = _buttonText
        End If
    End Sub

    Protected Overrides Function SaveSettingsToXML() As XElement
        Dim x = MyBase.SaveSettingsToXML
        x.SetElementValue("Text", _buttonText)
        x.SetElementValue("Appearance", SimpleButton1.Appearance.SaveAppearanceToString(_gadgetID))
        x.SetElementValue("ToolTipTitle", SimpleButton1.ToolTipTitle)
        x.SetElementValue("ToolTip", SimpleButton1.ToolTip)
        Dim sp = SimpleButton1.SuperTip
        If sp IsNot Nothing Then x.SetElementValue("SuperTip", sp.SaveToolTipToString)
        ' The image is stored as PNG Base64 text and the position as its integer enum value.
        x.SetElementValue("Image", SimpleButton1.Image.ToBase64String(System.Drawing.Imaging.ImageFormat.Png))
        x.SetElementValue("ImageLocation", CInt(SimpleButton1.ImageLocation))
        Return x
    End Function

    Protected Overrides Sub RestoreSettingFromXML(xmlStr As String)
        MyBase.RestoreSettingFromXML(xmlStr)
        _buttonText = ResStr(Nz(_settings...<Text>.Value, String.Empty))
        Dim ap = Nz(_settings...<Appearance>.Value, String.Empty).RestoreAppearance
        If ap IsNot Nothing Then SimpleButton1.Appearance.Assign(ap)
        SimpleButton1.Image = Nz(_settings...<Image>.Value, String.Empty).ToImg
        ' A missing element falls back to ImageLocation.Default, passed as text so it goes through
        ' the same ToInteger conversion as a stored value.
        SimpleButton1.ImageLocation = Nz(_settings...<ImageLocation>.Value, CType(ImageLocation.Default, String)).ToInteger

        ' A restorable super tip takes precedence; the plain title and text are applied only when
        ' none can be restored.
        Dim tx = Nz(_settings...<SuperTip>.Value, String.Empty)
        Dim st = tx.RestoreToolTipFromString
        If st IsNot Nothing Then
            SimpleButton1.SuperTip = st
        Else
            SimpleButton1.ToolTipTitle = Nz(_settings...<ToolTipTitle>.Value, String.Empty)
            SimpleButton1.ToolTip = Nz(_settings...<ToolTip>.Value, String.Empty)
        End If
        SimpleButton1.ButtonStyle = BorderStyles.UltraFlat
    End Sub

    Private Sub ButtonClicked(sender As Object, e As EventArgs) Handles SimpleButton1.Click
        PrepareAndRunCommand(_selectCommand, Nothing)
    End Sub
End Class

End Namespace
