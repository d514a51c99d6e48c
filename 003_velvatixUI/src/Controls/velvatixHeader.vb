' Wraps one DevExpress LabelControl as a header with a horizontal line above its text, and
' implements IpbsControl so a host can identify, persist and restore it. At runtime the Load
' handler styles the line and, if an icon name is set and the parent is a LayoutControl, puts the
' icon on the hosting layout item. UpdateText fills the label from a resource template.
' SaveSettings and RestoreSettings round-trip the appearance, line options, line color and tooltip
' through one XML element.
Imports velvatix.Helper
Imports velvatix.UI.Extensions
Namespace Controls
Public Class velvatixHeader
    Implements IpbsControl

    ''' <summary>
    ''' This is a resource key, not literal text: UpdateText resolves it through
    ''' SatResourceProxy.ResStr and uses the result as the format string.
    ''' </summary>
    Public _textTemplate As String = "Header"
    Dim _IconName As String = String.Empty
    Private _ctrId As String = String.Empty

    Public Function GetIdValue() As String Implements IpbsControl.GetIdValue
        ' The id is the prefix plus ctrId with no separator, e.g. ctrId "7" gives
        ' "velvatixHeader7". It becomes the id attribute in SaveSettings and the key for the
        ' appearance string.
        Return "velvatixHeader" & _ctrId
    End Function

    Public Sub New(ByVal ctrId As String)
        ' This call is required by the designer.
        InitializeComponent()
        _ctrId = ctrId
        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Private Sub velvatixHeader_Load(sender As Object, e As System.EventArgs) Handles Me.Load

        ' Styling is skipped in the designer, so values set there stay visible at design time and
        ' are overridden on each runtime load.
        If Me.DesignMode Then
        Else
            LabelControl1.LineVisible = True
            LabelControl1.ShowLineShadow = True
            LabelControl1.LineStyle = Drawing2D.DashStyle.Solid
            LabelControl1.LineLocation = DevExpress.XtraEditors.LineLocation.Top
            LabelControl1.LineOrientation = DevExpress.XtraEditors.LabelLineOrientation.Horizontal
            LabelControl1.Appearance.ImageAlign = ContentAlignment.MiddleLeft
            ' The icon is attached to the LayoutControlItem that hosts this control, not to the
            ' label. It has no effect unless the direct parent is a LayoutControl with an item for
            ' this control.
            If Not String.IsNullOrEmpty(_IconName) Then
                Dim tmpLayoutControl As DevExpress.XtraLayout.LayoutControl = TryCast(Me.Parent, DevExpress.XtraLayout.LayoutControl)

                If Not tmpLayoutControl Is Nothing Then
                    Dim item As DevExpress.XtraLayout.LayoutControlItem = tmpLayoutControl.GetItemByControl(Me)
                    If Not item Is Nothing Then
                        item.Image = velvatix.BO.ResourceProxy.GetImg(_IconName, Nothing)
                        item.ImageAlignment = System.Drawing.ContentAlignment.MiddleLeft
                        item.ImageToTextDistance = 10
                        item.SizeConstraintsType = DevExpress.XtraLayout.SizeConstraintsType.Custom
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' The arguments fill the placeholders of the resolved template. For example, a template
    ''' resolving to "Step {0} of {1}" with UpdateText(2, 5) shows "Step 2 of 5". Any exception,
    ''' such as a placeholder index beyond the arguments passed, is swallowed and leaves the
    ''' previous text.
    ''' </summary>
    Public Sub UpdateText(ParamArray para() As Object)
        Try
            LabelControl1.Text = String.Format(SatResourceProxy.ResStr(_textTemplate), para)

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Enum line options are written as integers and the line color as an HTML color string. The
    ''' SuperTip element is written only when the label has a tooltip.
    ''' </summary>
    Public Function SaveSettings() As System.Xml.Linq.XElement Implements IpbsControl.SaveSettings
        Dim VelvatixControl = <velvatixControl id=<%= GetIdValue() %> type=<%= Me.GetType() %>></velvatixControl>
        With VelvatixControl
            .SetElementValue("Appearance", LabelControl1.Appearance.SaveAppearanceToString(Me.GetIdValue))
            .SetElementValue("LineVisible", LabelControl1.LineVisible)
            .SetElementValue("ShowLineShadow", LabelControl1.ShowLineShadow)
            .SetElementValue("LineLocation", CType(LabelControl1.LineLocation, Integer))
            .SetElementValue("LineOrientation", CType(LabelControl1.LineOrientation, Integer))
            .SetElementValue("LineStyle", CType(LabelControl1.LineStyle, Integer))
            .SetElementValue("LineColor", System.Drawing.ColorTranslator.ToHtml(LabelControl1.LineColor))
            Dim st = LabelControl1.SuperTip
            If st IsNot Nothing Then .SetElementValue("SuperTip", st.SaveToolTipToString)
        End With
        Return VelvatixControl
    End Function
    Public Sub RestoreSettings(ByVal settingXML As System.Xml.Linq.XElement) Implements IpbsControl.RestoreSettings
        ' In VB, .Value on Descendants gives the first match's value, or Nothing when the element
        ' is absent, so each read is passed to Nz with a default. The appearance is applied only
        ' when parsing returns an object.
        Dim eapp As String = Nz(settingXML.Descendants("Appearance").Value, String.Empty)
        Dim appObj As DevExpress.XtraEditors.LabelControlAppearanceObject = eapp.RestoreAppearanceLabelControl
        If appObj IsNot Nothing Then
            LabelControl1.Appearance.Assign(appObj)
        End If

        Dim est As String = Nz(settingXML.Descendants("SuperTip").Value, String.Empty)
        Dim st As DevExpress.Utils.SuperToolTip = est.RestoreToolTipFromString
        If st IsNot Nothing Then
            ' The tooltip is created first when absent, because Assign copies into an existing
            ' instance.
            If LabelControl1.SuperTip Is Nothing Then LabelControl1.SuperTip = New DevExpress.Utils.SuperToolTip()
            LabelControl1.SuperTip.Assign(st)
        End If
        ' Image alignment is fixed on every restore and is not part of the saved settings.
        LabelControl1.ImageAlignToText = DevExpress.XtraEditors.ImageAlignToText.LeftCenter

        LabelControl1.LineVisible = Nz(settingXML.Descendants("LineVisible").Value, True)
        LabelControl1.ShowLineShadow = Nz(settingXML.Descendants("ShowLineShadow").Value, True)
        LabelControl1.LineOrientation = Nz(settingXML.Descendants("LineOrientation").Value, 0).ToInteger
        LabelControl1.LineLocation = Nz(settingXML.Descendants("LineLocation").Value, 0).ToInteger
        LabelControl1.LineStyle = Nz(settingXML.Descendants("LineStyle").Value, 0).ToInteger

        LabelControl1.LineColor = System.Drawing.ColorTranslator.FromHtml(Nz(settingXML.Descendants("LineColor").Value, String.Empty))
    End Sub

    ''' <summary>
    ''' Returns the inner label rather than this user control.
    ''' </summary>
    Public Function GetCoreControl() Implements IpbsControl.GetCoreControl
        Return LabelControl1
    End Function

    Public Sub SaveState() Implements IpbsControl.SaveState

    End Sub

    Public Sub LoadState() Implements IpbsControl.LoadState

    End Sub

    Public Sub Translate() Implements IpbsControl.Translate

    End Sub
End Class
End Namespace
