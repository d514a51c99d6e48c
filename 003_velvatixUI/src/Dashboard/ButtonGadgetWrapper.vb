' Puts the button gadget into a layout and exposes its settings to a property grid.
' ButtonGadgetLayoutItem hosts the control and supplies its icon and display name.
' ButtonGadgetLayoutItemProperties wraps such an item, and each property reads or writes straight
' through to the gadget's fields, its SimpleButton1 or the layout item. Edits therefore land on
' the live objects and are persisted by the gadget's own XML save. String setters turn Nothing
' into empty text, as RestoreSettingFromXML does when reading.
Imports System.ComponentModel
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraLayout
Imports velvatix.Helper

Namespace Dashboard
Public Class ButtonGadgetLayoutItem
    Inherits GadgetLayoutItem

    Public Function GetGadget() As ButtonGadget
        ' Returns Nothing when the hosted control is not a ButtonGadget.
        Return TryCast(controlCore, ButtonGadget)
    End Function

    Protected Overrides Function GetGadgetIcon() As Image
        Return Localization.ResImg_DX("support/feature", 16)
    End Function

    Protected Overrides Function GetGadgetName() As String
        Return ResStr("Button Gadget")
    End Function
End Class

Public Class ButtonGadgetLayoutItemProperties
    Inherits BasePropertyGridObjectWrapper

    ''' <summary>
    ''' Hidden from the grid; a typed view of the wrapped object that the other properties go
    ''' through.
    ''' </summary>
    <Browsable(False)> Public ReadOnly Property GadgetLayoutItem As ButtonGadgetLayoutItem
        Get
            Return TryCast(WrappedObject, ButtonGadgetLayoutItem)
        End Get
    End Property

    <Category("9.Button")>
    Public ReadOnly Property Button As SimpleButton
        Get
            Dim item = TryCast(WrappedObject, ButtonGadgetLayoutItem)
            ' Hands the button object itself to the grid, so all of its own properties can be
            ' edited there; Nothing when the wrapped object is not a ButtonGadgetLayoutItem.
            If item IsNot Nothing Then Return item.GetGadget.SimpleButton1
            Return Nothing
        End Get
    End Property

    <Category(".GadgetCode")>
    <Description("Gadget code is used to identify datasource. So another button gadget can explicitly point out which data is going to be processed. Ex. lanletec://Form?id=ABC&gadget=Grid1 -> send all data of gadget Grid1 to a new form ABC.")>
    Public Property GadgetCode As String
        Get
            Return GadgetLayoutItem.GetGadget._gadgetCode
        End Get
        Set(value As String)
            GadgetLayoutItem.GetGadget._gadgetCode = Nz(value, String.Empty)
        End Set
    End Property

    <Category(".Title")>
    <Description("The Gadget title")>
    Public Property Title As String
        Get
            Return GadgetLayoutItem.GetGadget._title
        End Get
        Set(value As String)
            GadgetLayoutItem.GetGadget._title = Nz(value, String.Empty)
        End Set
    End Property

    <Category("1.Template")> <Description("The Gadget Template, this is the target of the button action")> <TypeConverter(GetType(TemplateNameConverter))>
    Public Property Template As String
        Get
            Return GadgetLayoutItem.Template
        End Get
        Set(value As String)
            ' Unlike most properties here, the template is kept on the layout item rather than on
            ' the gadget.
            GadgetLayoutItem.Template = value
        End Set
    End Property

    <Category("2.Apearance")> <Description("The button text")>
    Public Property TextTemplate As String
        Get
            Return GadgetLayoutItem.GetGadget._buttonText
        End Get
        Set(value As String)
            ' Only the stored template changes; the caption on screen follows at the next
            ' RefreshGadget, which decorates any boxed variables from the gadget dictionary.
            GadgetLayoutItem.GetGadget._buttonText = Nz(value, String.Empty)
        End Set
    End Property

    <Category("2.Appearance")>
    <DefaultValue(BorderStyles.NoBorder)>
    <Description("The Gadget border")>
    Public Property BorderStyle As BorderStyles
        Get
            Return GadgetLayoutItem.BorderStyle
        End Get
        Set(value As BorderStyles)
            GadgetLayoutItem.BorderStyle = value
        End Set
    End Property

    <Category("2.Appearance")> <Description("The Gadget minimum size")>
    Public Property MinimumSize As Size
        Get
            Return GadgetLayoutItem.MinSize
        End Get
        Set(value As Size)
            Dim cs = GadgetLayoutItem.SizeConstraintsType
            ' The sizes are assigned while the constraint type is Custom, and the previous type is
            ' put back afterwards unless it was Default, which would discard the custom sizes.
            GadgetLayoutItem.SizeConstraintsType = SizeConstraintsType.Custom
            ' The control minimum and the item minimum both receive the same size.
            GadgetLayoutItem.ControlMinSize = value
            GadgetLayoutItem.MinSize = value
            If cs <> SizeConstraintsType.Default Then GadgetLayoutItem.SizeConstraintsType = cs
        End Set
    End Property

    <Category("2.Link command")>
    Public Property LinkCommand As String
        Get
            Return GadgetLayoutItem.GetGadget._selectCommand
        End Get
        Set(value As String)
            value = Nz(value, String.Empty)
            ' ButtonClicked passes this command to PrepareAndRunCommand on each click.
            GadgetLayoutItem.GetGadget._selectCommand = value
        End Set
    End Property

    <Category("3.Appearance")>
    Public Property Image As Image
        Get
            Return GadgetLayoutItem.GetGadget.SimpleButton1.Image
        End Get
        Set(value As Image)
            ' Assigned directly to the button; SaveSettingsToXML later writes it out as PNG
            ' Base64.
            GadgetLayoutItem.GetGadget.SimpleButton1.Image = value
        End Set
    End Property

    <Category("3.Appearance")>
    Public Property ImageAligment As ImageLocation
        Get
            Return GadgetLayoutItem.GetGadget.SimpleButton1.ImageLocation
        End Get
        Set(value As ImageLocation)
            ' Writes the button's ImageLocation, which the gadget saves as its integer value.
            GadgetLayoutItem.GetGadget.SimpleButton1.ImageLocation = value
        End Set
    End Property

    <Category("3.Appearance")>
    Public Property ToolTipTitle As String
        Get
            Return GadgetLayoutItem.GetGadget.SimpleButton1.ToolTipTitle
        End Get
        Set(value As String)
            ' When a super tip can be restored, RestoreSettingFromXML skips the stored
            ' ToolTipTitle and ToolTip, so these values show only for gadgets without one.
            GadgetLayoutItem.GetGadget.SimpleButton1.ToolTipTitle = Nz(value, String.Empty)
        End Set
    End Property

    <Category("3.Appearance")>
    Public Property ToolTip As String
        Get
            Return GadgetLayoutItem.GetGadget.SimpleButton1.ToolTip
        End Get
        Set(value As String)
            GadgetLayoutItem.GetGadget.SimpleButton1.ToolTip = Nz(value, String.Empty)
        End Set
    End Property

    Public Overrides Function Clone() As BasePropertyGridObjectWrapper
        ' Returns a new wrapper; nothing is copied from this instance.
        Return New ButtonGadgetLayoutItemProperties
    End Function
End Class
End Namespace
