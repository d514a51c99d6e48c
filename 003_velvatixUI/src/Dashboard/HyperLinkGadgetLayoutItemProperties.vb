' Exposes a hyperlink gadget's layout item in the property grid, mapping each property onto the
' item itself or onto the gadget's _linkText, _selectCommand and HyperLinkEdit1 settings. These
' are the values HyperLinkGadget persists: SaveSettingsToXML writes them out and
' RestoreSettingFromXML reads them back. Caption edits reach the visible text only when the gadget
' next runs LoadGadget or RefreshGadget, whereas image and tooltip edits land on HyperLinkEdit1
' immediately.
Imports DevExpress.XtraLayout
Imports System.ComponentModel
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Controls
Imports velvatix.Helper
Namespace Dashboard
Public Class HyperLinkGadgetLayoutItemProperties
    Inherits BasePropertyGridObjectWrapper
    ''' <summary>
    ''' Hidden from the grid; it is the typed accessor the other properties use and yields Nothing
    ''' when the wrapped object is another type.
    ''' </summary>
    <Browsable(False)>
    Public ReadOnly Property GadgetLayoutItem As HyperLinkGadgetLayoutItem
        Get
            Return TryCast(Me.WrappedObject, HyperLinkGadgetLayoutItem)
        End Get
    End Property

#Region " methods map"
    <System.ComponentModel.Category("9.Link")>
    Public ReadOnly Property Link As DevExpress.XtraEditors.HyperLinkEdit
        Get
            ' Unlike the other properties, checks the cast and returns Nothing rather than
            ' throwing when the wrapped object is not a HyperLinkGadgetLayoutItem.
            Dim lip = TryCast(Me.WrappedObject, Dashboard.HyperLinkGadgetLayoutItem)
            If lip IsNot Nothing Then
                Return lip.GetGadget.HyperLinkEdit1
            End If
            Return Nothing
        End Get
    End Property


    <Description("Gadget code is used to identify datasource. So another button gadget can explicitly point out which data is going to be processed. Ex. phoebus://Form?id=ABC&gadget=Grid1 -> send all data of gadget Grid1 to a new form ABC.")>
    <Category(".GadgetCode")>
    Public Property GadgetCode As String
        Get
            Return Me.GadgetLayoutItem.GetGadget._gadgetCode
        End Get
        Set(value As String)
            Me.GadgetLayoutItem.GetGadget._gadgetCode = StrUtilities.Nz(value, String.Empty)
        End Set
    End Property
    <Category(".Title")>
    Public Property Title As String
        Get
            Return Me.GadgetLayoutItem.GetGadget._title
        End Get
        Set(value As String)
            value = StrUtilities.Nz(value, String.Empty)
            Me.GadgetLayoutItem.GetGadget._title = value
        End Set
    End Property
    <Category("1.Template")>
    <Description("The Gadget Template, this is the target of the link action")>
    <TypeConverter(GetType(TemplateNameConverter))>
    Public Property Template As String
        Get
            Return Me.GadgetLayoutItem.Template
        End Get
        Set(value As String)
            Me.GadgetLayoutItem.Template = value
        End Set
    End Property
    <Category("3.Appearance")>
    <Description("The link caption. (put variable in square boxes)")>
    Public Property Caption As String
        Get
            ' Maps to _linkText, saved under the Text element, not to
            ' HyperLinkEdit1.Properties.Caption, which is saved separately as Caption. On load or
            ' refresh, if GetBoxedVariables finds square-box variables the shown text is
            ' DecorateWithDictionary over GetGadgetDictionary, otherwise _linkText as written.
            Return Me.GadgetLayoutItem.GetGadget._linkText
        End Get
        Set(value As String)
            Me.GadgetLayoutItem.GetGadget._linkText = StrUtilities.Nz(value, String.Empty)
        End Set
    End Property
    <System.ComponentModel.DefaultValue(0)>
    <Category("3.Appearance")>
    <Description("The Gadget border")>
    Public Property BorderStyle As BorderStyles
        Get
            Return Me.GadgetLayoutItem.BorderStyle
        End Get
        Set(ByVal value As BorderStyles)
            Me.GadgetLayoutItem.BorderStyle = value
        End Set
    End Property

    <Category("1.Link command")>
    Public Property LinkCommand As String
        Get
            ' HyperLinkEdit1_OpenLink passes this _selectCommand value to PrepareAndRunCommand
            ' each time the link is opened.
            Return Me.GadgetLayoutItem.GetGadget._selectCommand
        End Get
        Set(ByVal value As String)
            value = StrUtilities.Nz(value, String.Empty)
            Me.GadgetLayoutItem.GetGadget._selectCommand = value
        End Set
    End Property
    <Category("3.Appearance")>
    Public Property Image As Image
        Get
            ' Saved as a base64 PNG string in the Image element and rebuilt with ToImg on restore;
            ' ImageAligment is saved as its integer value.
            Return Me.GadgetLayoutItem.GetGadget.HyperLinkEdit1.Properties.Image

        End Get
        Set(value As Image)
            Me.GadgetLayoutItem.GetGadget.HyperLinkEdit1.Properties.Image = value
        End Set
    End Property
    <Category("3.Appearance")>
    Public Property ImageAligment As DevExpress.Utils.HorzAlignment
        Get
            Return Me.GadgetLayoutItem.GetGadget.HyperLinkEdit1.Properties.ImageAlignment

        End Get
        Set(value As DevExpress.Utils.HorzAlignment)
            Me.GadgetLayoutItem.GetGadget.HyperLinkEdit1.Properties.ImageAlignment = value
        End Set
    End Property
    <Category("3.Appearance")>
    Public Property ToolTipTitle As String
        Get
            ' On restore these two are applied only when no SuperTip was saved; if one was, the
            ' SuperTip is set instead and the stored title and text are ignored.
            Return Me.GadgetLayoutItem.GetGadget.HyperLinkEdit1.ToolTipTitle

        End Get
        Set(value As String)
            Me.GadgetLayoutItem.GetGadget.HyperLinkEdit1.ToolTipTitle = StrUtilities.Nz(value, String.Empty)
        End Set
    End Property
    <Category("3.Appearance")>
    Public Property ToolTip As String
        Get
            Return Me.GadgetLayoutItem.GetGadget.HyperLinkEdit1.ToolTip

        End Get
        Set(value As String)
            Me.GadgetLayoutItem.GetGadget.HyperLinkEdit1.ToolTip = StrUtilities.Nz(value, String.Empty)
        End Set
    End Property
#End Region

    Public Overrides Function Clone() As BasePropertyGridObjectWrapper
        ' Returns a fresh wrapper built with the default constructor; none of this instance's
        ' state is passed to it.
        Return New HyperLinkGadgetLayoutItemProperties
    End Function
End Class
End Namespace
