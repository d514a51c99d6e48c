Imports DevExpress.XtraEditors
Imports System.ComponentModel
Imports DevExpress.XtraEditors.Controls
Imports velvatix.BO.Forms
Imports System.Xml.Linq
Imports DevExpress.XtraLayout
Imports velvatix.Helper
Imports DevExpress.Utils
Imports System.Drawing.Imaging
Imports velvatix.UI.Extensions

Namespace Forms
    ''' <summary>
    ''' Check box editor for a spreadsheet cell holding a Y/N value. It submits changes to the
    ''' enclosing UserForm and saves its look as XML.
    ''' </summary>
    Public Class velvatixCheckBox
        Inherits CheckEdit
        Implements IpbsEditor

#Region "IpbsEditor Implmentation"
        Private _myCellInfo As CellInfo
        Public Property MyCellinfo As BO.Forms.CellInfo Implements IpbsEditor.MyCellinfo
            Get
                If (_myCellInfo Is Nothing) Then
                End If
                Return _myCellInfo
            End Get
            Set(ByVal value As BO.Forms.CellInfo)
                _myCellInfo = value
            End Set
        End Property


        Public Function GetValueID() As String Implements IpbsEditor.GetValueID
            ' Without cell info, the ID falls back to ToString and is not tied to a cell name.
            If _myCellInfo Is Nothing Then Return Me.ToString
            Return _myCellInfo.Name
        End Function

        Public Property Value As String Implements IpbsEditor.Value
            Get
                ' Indeterminate maps to an empty string, matching the setter, so an empty value
                ' round-trips to the grayed state.
                Select Case CheckState
                    Case Windows.Forms.CheckState.Checked
                        Return "Y"
                    Case Windows.Forms.CheckState.Unchecked
                        Return "N"
                    Case Else
                        Return String.Empty
                End Select
            End Get
            Set(ByVal value As String)
                ' Matching ignores case. Null or empty gives Indeterminate, "Y", "TRUE" or "1"
                ' checks, and "N", "FALSE" or "0" unchecks. Any other text, such as "yes", leaves
                ' the current state unchanged.
                value = StrUtilities.Nz(value, String.Empty)
                Dim targetValue = value.ToUpper
                If targetValue = String.Empty Then
                    CheckState = Windows.Forms.CheckState.Indeterminate
                ElseIf targetValue = "Y" OrElse targetValue = "TRUE" OrElse targetValue = "1" Then
                    CheckState = Windows.Forms.CheckState.Checked
                ElseIf targetValue = "N" OrElse targetValue = "FALSE" OrElse targetValue = "0" Then
                    CheckState = Windows.Forms.CheckState.Unchecked
                End If
            End Set
        End Property

        Public Function TextVisible() As Boolean Implements IpbsEditor.TextVisible
            Return True
        End Function

        Public Property Editable As Boolean Implements IpbsEditor.Editable
            Get
                Return Properties.ReadOnly
            End Get
            Set(ByVal value As Boolean)
                Properties.ReadOnly = value
            End Set
        End Property

        Friend Sub UpdateControlValue()
            ' Visibility from the conditional format is applied before the value and colours.
            ' MyCellinfo must be set, because it is dereferenced without a check.
            FormControlExtrension.SetVisibilityBaseOnConditionalFormat(Me, MyCellinfo)
            Value = MyCellinfo.Text
            ' Colours are overwritten only when the cell has a new conditional format; otherwise
            ' the previous colours stay.
            If MyCellinfo.HavingNewConditionalFormat Then
                Properties.Appearance.BackColor = MyCellinfo.BackColor
                Properties.Appearance.ForeColor = MyCellinfo.ForeColor
            End If
            FormControlExtrension.ShowValidationIcon(Me, MyCellinfo)
        End Sub

        Private Sub IpbsEditor_UpdateControlValue() Implements IpbsEditor.UpdateControlValue
            Me.UpdateControlValue()
        End Sub

        Public Function SaveSettings() As System.Xml.Linq.XElement Implements IpbsEditor.SaveSettings
            ' MyCellinfo must be non-null here, since CellAddress and MappedToField are read
            ' unconditionally.
            Dim ctlSetting = <velvatixControl id=<%= Me.GetValueID %> type=<%= Me.GetType %> name=<%= MyCellinfo.CellAddress %>
                                                            mappedto=<%= MyCellinfo.MappedToField %>></velvatixControl>
            With ctlSetting : .SetElementValue("CheckStyle", CInt(Me.Properties.CheckStyle))
                .SetElementValue("Text", Me.Text)
                .SetElementValue("AllowGrayed", Me.Properties.AllowGrayed)
                ' Images are written as base64 PNG, and RestoreSettings decodes them with ToImg.
                .SetElementValue("PictureChecked", Me.Properties.PictureChecked.ToBase64String(ImageFormat.Png))
                .SetElementValue("PictureGrayed", Me.Properties.PictureGrayed.ToBase64String(ImageFormat.Png))
                .SetElementValue("PictureUnchecked", Me.Properties.PictureUnchecked.ToBase64String(ImageFormat.Png))
                Dim tooltip = Me.SuperTip
                ' The SuperTip element is written only when a tooltip exists.
                If tooltip IsNot Nothing Then
                    .SetElementValue("SuperTip", tooltip.SaveToolTipToString)
                End If
                Return ctlSetting
            End With
        End Function

        Public Sub RestoreSettings(ByVal settingXML As System.Xml.Linq.XElement) _
            Implements IpbsEditor.RestoreSettings
            Properties.CheckStyle = StrUtilities.Nz(settingXML.Descendants("CheckStyle").Value, CStr(0)).ToInteger
            Text = StrUtilities.Nz(settingXML.Descendants("Text").Value, String.Empty)
            ' CBool reads the "true" or "false" text that SetElementValue writes for a Boolean.
            Properties.AllowGrayed = CBool(StrUtilities.Nz(settingXML.Descendants("AllowGrayed").Value, CStr(False)))
            With Me.Properties
                Dim pair As String = ""
                pair = StrUtilities.Nz(settingXML.Descendants("PictureChecked").Value, String.Empty)
                .PictureChecked = pair.ToImg()
                pair = StrUtilities.Nz(settingXML.Descendants("PictureGrayed").Value, String.Empty)
                .PictureGrayed = pair.ToImg()
                pair = StrUtilities.Nz(settingXML.Descendants("PictureUnchecked").Value, String.Empty)
                .PictureUnchecked = pair.ToImg()
            End With

            Dim tooltipString = StrUtilities.Nz(settingXML.Descendants("SuperTip").Value, String.Empty)
            Dim tooltip = tooltipString.RestoreToolTipFromString()
            ' When the saved string yields no tooltip, the current SuperTip is kept.
            If tooltip IsNot Nothing Then Me.SuperTip = tooltip
        End Sub

        Public Sub SettingsAfterRestoring() Implements IpbsEditor.SettingsAfterRestoring

        End Sub

#End Region

        Protected Sub SubmitValue()
            ' Values are submitted only when the parent is not a GridControl or TreeList. A
            ' parentless editor also takes this branch, and submits only if a UserForm ancestor is
            ' found.
            If Me.Parent Is Nothing OrElse
                (Not TypeOf (Me.Parent) Is DevExpress.XtraGrid.GridControl AndAlso
                    Not TypeOf (Me.Parent) Is DevExpress.XtraTreeList.TreeList) Then
                'form without grid
                Dim userForm = Me.GetParent(Of UserForm)()
                If userForm IsNot Nothing Then userForm.SubmitValue(Me)
            Else
                'when use this control in grid then don't need
            End If
        End Sub

        ''' <summary>
        ''' Private; instances are made through CreateCheckBox, which returns Nothing for a null
        ''' info.
        ''' </summary>
        Private Sub New(ByVal info As CellInfo)

            _myCellInfo = info
            ' Uses the mapped field, or the cell address when no field is mapped. For example,
            ' address B4 with no field gives "chkB4".
            Name = $"chk{StrUtilities.Nz(info.MappedToField, info.CellAddress)}"
            Me.Value = info.Text
            InitiateEditor()
        End Sub

        Public Shared Function CreateCheckBox(ByVal info As CellInfo) As velvatixCheckBox
            If info Is Nothing Then Return Nothing
            Dim chk As New velvatixCheckBox(info)
            Return chk
        End Function

        Private Sub InitiateEditor()

        End Sub

        Protected Overrides Sub OnEnter(ByVal e As EventArgs)
            ' Base handling runs first, then the form is told which editor has focus.
            MyBase.OnEnter(e)
            Dim userForm = Me.GetParent(Of UserForm)()
            If userForm IsNot Nothing Then userForm.EnterEditor(Me)
        End Sub

        Protected Overrides Sub OnEditValueChanged()
            ' Every edit-value change is submitted at once, not when the control is left.
            MyBase.OnEditValueChanged()
            SubmitValue()
        End Sub

        Private Sub wrControl_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
            If e.KeyCode = Keys.Enter Then
                Dim userForm = Me.GetParent(Of UserForm)()
                If userForm IsNot Nothing Then userForm.SelectNextControl(Me, True, True, True, True)
            End If
        End Sub
    End Class

    ''' <summary>
    ''' Layout item that hosts a velvatixCheckBox. GetEditor returns Nothing for any other control.
    ''' </summary>
    Public Class velvatixCheckBoxLayoutItem
        Inherits LayoutControlItem

        Public Function GetEditor() As velvatixCheckBox
            Return TryCast(Control, velvatixCheckBox)
        End Function

    End Class

    ''' <summary>
    ''' Property-grid wrapper for check box layout items. Its properties use LayoutItem and
    ''' GetEditor without null checks.
    ''' </summary>
    Public Class velvatixCheckBoxLayoutItemProperties
        Inherits BasePropertyGridObjectWrapper

        Protected ReadOnly Property LayoutItem() As velvatixCheckBoxLayoutItem
            Get
                Return TryCast(WrappedObject, velvatixCheckBoxLayoutItem)
            End Get
        End Property


#Region "Caption's Appearance"
        <Category("2.Caption"), Description("The textbox appearance")>
        Public Property AppearanceItemCaption() As AppearanceObject
            Get
                Return LayoutItem.AppearanceItemCaption
            End Get
            Set(ByVal value As AppearanceObject)
                If (value Is Nothing) Then
                    LayoutItem.AppearanceItemCaption.Assign(AppearanceDefault.Empty)
                Else
                    LayoutItem.AppearanceItemCaption.Assign(value)
                End If

            End Set
        End Property

#End Region

        <Category("2.Caption"), Description("The textbox appearance")>
        Public Property Image() As Image
            Get
                Return Me.LayoutItem.Image
            End Get
            Set(ByVal value As Image)
                Me.LayoutItem.Image = value
            End Set
        End Property

        <Category("3.TextBox"), Description("The textbox alignment")>
        Public Property ControlAlignment() As ContentAlignment
            Get
                Return LayoutItem.ControlAlignment
            End Get
            Set(ByVal value As ContentAlignment)
                LayoutItem.ControlAlignment = value
            End Set
        End Property

        <Category("5.Check Style")>
        <Description("The check box list")>
        Public Property Text As String
            Get
                Return LayoutItem.GetEditor().Text
            End Get
            Set(ByVal value As String)
                ' A null from the grid is stored as empty text.
                LayoutItem.GetEditor().Text = StrUtilities.Nz(value, String.Empty)
            End Set
        End Property

        <Description("The check box list")>
        <Category("5.Check Style")>
        Public Property CheckStyle As CheckStyles
            Get
                Return LayoutItem.GetEditor().Properties.CheckStyle
            End Get
            Set(ByVal value As CheckStyles)
                LayoutItem.GetEditor().Properties.CheckStyle = value
            End Set
        End Property

        <Description("The check box list")>
        <Category("5.Check Style")>
        Public Property AllowGrayed As Boolean
            Get
                Return LayoutItem.GetEditor().Properties.AllowGrayed
            End Get
            Set(ByVal value As Boolean)
                LayoutItem.GetEditor().Properties.AllowGrayed = value
            End Set
        End Property

        <Description("The check box list")>
        <Category("5.Check Style")>
        Public Property PictureUnchecked As Image
            Get
                Return LayoutItem.GetEditor().Properties.PictureUnchecked
            End Get
            Set(ByVal value As Image)
                LayoutItem.GetEditor().Properties.PictureUnchecked = value
            End Set
        End Property

        <Description("The check box list")>
        <Category("5.Check Style")>
        Public Property PictureChecked As Image
            Get
                Return LayoutItem.GetEditor().Properties.PictureChecked
            End Get
            Set(ByVal value As Image)
                LayoutItem.GetEditor().Properties.PictureChecked = value
            End Set
        End Property

        <Description("The check box list")>
        <Category("5.Check Style")>
        Public Property PictureGrayed As Image
            Get
                Return LayoutItem.GetEditor().Properties.PictureGrayed
            End Get
            Set(ByVal value As Image)
                LayoutItem.GetEditor().Properties.PictureGrayed = value
            End Set
        End Property

        Public ReadOnly Property Editor() As velvatixCheckBox
            Get
                Dim li As velvatixCheckBoxLayoutItem = TryCast(Me.WrappedObject, velvatixCheckBoxLayoutItem)
                ' CType throws if the hosted control is another type, whereas GetEditor returns
                ' Nothing.
                Return If(li Is Nothing, Nothing, CType(li.Control, velvatixCheckBox))
            End Get
        End Property
        Public Overrides Function Clone() As BasePropertyGridObjectWrapper
            ' Returns a new wrapper with no wrapped object; no settings are carried over.
            Return New velvatixCheckBoxLayoutItemProperties()
        End Function

    End Class

End Namespace
