Imports System.ComponentModel
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraTreeList
Imports DevExpress.XtraEditors
Imports System.Linq
Imports DevExpress.Sparkline
Imports velvatix.Helper
Imports velvatix.UI.Extensions
Namespace Dashboard
''' <summary>
''' Link gadget. It shows _linkText with boxed variables filled in, and clicking the link runs
''' _selectCommand.
''' </summary>
Public Class HyperLinkGadget
    ''' <summary>
    ''' Raw caption template that is saved and restored. HyperLinkEdit1.Text holds only the
    ''' filled-in result, and it is rebuilt from this field on load and refresh.
    ''' </summary>
    Friend _linkText As String = "Link"

    Public Sub New(id As String)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        If String.IsNullOrWhiteSpace(id) = True Then
            ' The hash is an Integer and may be negative, so a name such as "G-1234" is possible.
            Me._gadgetID = Guid.NewGuid.GetHashCode
            Me._isNew = True
        Else
            Me._gadgetID = id
            Me._isNew = False
        End If
        Me.Name = ("G" & Me._gadgetID)
        HyperLinkEdit1.BorderStyle = BorderStyles.NoBorder
        Me.BorderStyle = BorderStyle.None
    End Sub

#Region " saving / restoring"
    ''' <summary>
    ''' Save gadget setting to an XElement
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks>setting saved:
    ''' 1. gadget text
    ''' 2. gadget appearance </remarks>
    Protected Overrides Function SaveSettingsToXML() As System.Xml.Linq.XElement
        Dim res As System.Xml.Linq.XElement = MyBase.SaveSettingsToXML
        res.SetElementValue(XName.Get("Text"), _linkText)
        res.SetElementValue(XName.Get("Caption"), ResStr(HyperLinkEdit1.Properties.Caption))
        res.SetElementValue(XName.Get("Appearance"), SaveAppearanceToString(HyperLinkEdit1.Properties.Appearance, _gadgetID))
        res.SetElementValue(XName.Get("ToolTipTitle"), HyperLinkEdit1.ToolTipTitle)
        res.SetElementValue(XName.Get("ToolTip"), HyperLinkEdit1.ToolTip)
        Dim sp = HyperLinkEdit1.SuperTip
        If sp IsNot Nothing Then
            res.SetElementValue(XName.Get("SuperTip"), SaveToolTipToString(sp))
        End If
        'Xu ly hinh anh
        res.SetElementValue(XName.Get("Image"), HyperLinkEdit1.Properties.Image.ToBase64String(System.Drawing.Imaging.ImageFormat.Png))  'tra ve base64 string
        res.SetElementValue(XName.Get("ImageAlignment"), CInt(HyperLinkEdit1.Properties.ImageAlignment))
        Return res
    End Function

    ''' <summary>
    ''' Restore setting from string
    ''' </summary>
    ''' <param name="xmlStr">Xml string contain setting.</param>
    Protected Overrides Sub RestoreSettingFromXML(ByVal xmlStr As String)
        ' Runs first, because every value read below comes from _settings.
        MyBase.RestoreSettingFromXML(xmlStr)
        '1. Gadget text
        _linkText = ResStr(StrUtilities.Nz(_settings...<Text>.Value, String.Empty))
        '2. gadget appearance
        Dim apb = RestoreAppearance(StrUtilities.Nz(_settings...<Appearance>.Value, String.Empty))
        ' When RestoreAppearance gives Nothing, the designer appearance is kept.
        If apb IsNot Nothing Then
            HyperLinkEdit1.Properties.Appearance.Assign(apb)
        End If

        'Last: restore tooltip
        Dim spString As String = StrUtilities.Nz(_settings...<SuperTip>.Value, String.Empty)
        ' The SuperTip element is written only when a SuperTip exists. When none is restored, the
        ' plain ToolTipTitle and ToolTip are used instead.
        Dim sp = RestoreToolTipFromString(spString)
        If sp IsNot Nothing Then
            HyperLinkEdit1.SuperTip = sp
        Else
            'Last: restore tooltip
            HyperLinkEdit1.ToolTipTitle = StrUtilities.Nz(_settings...<ToolTipTitle>.Value, String.Empty)
            HyperLinkEdit1.ToolTip = StrUtilities.Nz(_settings...<ToolTip>.Value, String.Empty)

        End If
        'Restore hinh anh
        HyperLinkEdit1.Properties.Image = StrUtilities.Nz(_settings...<Image>.Value, String.Empty).ToImg
        ' Saved as the enum's Integer value. A missing element falls back to
        ' HorzAlignment.Default.
        HyperLinkEdit1.Properties.ImageAlignment = StrUtilities.Nz(_settings...<ImageAlignment>.Value, CInt(DevExpress.Utils.HorzAlignment.Default)).ToInteger

        ' Forces no border on the edit after everything else has been restored.
        HyperLinkEdit1.BorderStyle = BorderStyles.NoBorder
    End Sub
#End Region


    Public Overrides Sub LoadGadget()
        MyBase.RefreshGadget()
        'Core logic behind gadget here
        If _settings Is Nothing Then
            ' Reads stored settings only when none are loaded yet, so settings already restored
            ' from XML are not read again.
            Me.ReadGadgetSettingFromRFMSC(Me.GadgetID)
        End If

        Dim lstBox = GetBoxedVariables(_linkText, False)
        ' Only a caption with boxed variables, e.g. "Total [Amount]", goes through
        ' DecorateWithDictionary. Any other caption is shown as it is.
        If lstBox.Count > 0 Then
            Dim str As String = _linkText
            Me.HyperLinkEdit1.Text = DecorateWithDictionary(str, GetGadgetDictionary, False, "")
        Else
            Me.HyperLinkEdit1.Text = _linkText
        End If

        ' Only LoadGadget applies _borderStyle; RefreshGadget leaves the panel border unchanged.
        Me.GadgetRootPanel.BorderStyle = _borderStyle

    End Sub

    ''' <summary>
    ''' Update the DX controls for gadget
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub RefreshGadget()
        MyBase.RefreshGadget()
        'Core logic behind gadget here

        Dim lstBox = GetBoxedVariables(_linkText, False)
        If lstBox.Count > 0 Then
            Dim str As String = _linkText
            Me.HyperLinkEdit1.Text = DecorateWithDictionary(str, GetGadgetDictionary, False, "")
        Else
            'phoi cai variable trong nay len cai text, sao nay doc ra
            Me.HyperLinkEdit1.Text = _linkText
        End If

    End Sub

    ''' <summary>
    ''' Every click runs the gadget's _selectCommand with no extra argument.
    ''' </summary>
    Private Sub HyperLinkEdit1_OpenLink(sender As Object, e As DevExpress.XtraEditors.Controls.OpenLinkEventArgs) Handles HyperLinkEdit1.OpenLink
        '1.86  prepare and run command
        PrepareAndRunCommand(Me._selectCommand, Nothing)

    End Sub
End Class
End Namespace
