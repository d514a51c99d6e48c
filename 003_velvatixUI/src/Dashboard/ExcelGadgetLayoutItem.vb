' Supplies the Excel variant of the dashboard gadget layout item, and the object that a property
' grid edits for it. The item changes only the icon and the localized name shown in customization,
' and it exposes its control as an ExcelGadget. The property wrapper reads and writes the gadget
' through that item. Template and DisplayRange go through the base item's setters, which refresh
' the gadget. GadgetCode and Title are written straight to the gadget's fields with no refresh.
Imports DevExpress.Utils
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Views.Widget
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraLayout
Imports DevExpress.XtraLayout.Customization
Imports velvatix.Helper
Imports velvatix.Helper.StrUtilities
Imports velvatix.Helper.SatResourceProxy
Imports DevExpress.XtraLayout.Facades
Imports velvatix.Helper.spcExtensions
Imports System.ComponentModel

Namespace Dashboard
Public Class ExcelGadgetLayoutItem
    Inherits GadgetLayoutItem
    Protected Overrides Function GetGadgetIcon() As System.Drawing.Image
        Return velvatix.BO.ResourceProxy.GetImg("miniExcel")
    End Function

    Protected Overrides Function GetGadgetName() As String
        Return ResStr("Excel Gadget")
    End Function
    ''' <summary>
    ''' TryCast yields Nothing when the control built by the base class is not an ExcelGadget, so
    ''' the wrapper members that call this need the Excel control to be in place.
    ''' </summary>
    Friend Function GetGadget() As Dashboard.ExcelGadget
        Return TryCast(controlCore, ExcelGadget)
    End Function
End Class

Public Class ExcelGadgetLayoutItemProperties
    Inherits BasePropertyGridObjectWrapper
    Protected ReadOnly Property GadgetLayoutItem As ExcelGadgetLayoutItem
        Get
            Return TryCast(WrappedObject, ExcelGadgetLayoutItem)
        End Get
    End Property
    ''' <summary>
    ''' Category names begin with a digit or a dot so that the property grid's alphabetical category
    ''' sort puts the groups in a chosen order.
    ''' </summary>
    <Category("9.GridView View")>
    Public ReadOnly Property Browser As WebBrowser
        Get
            Return GadgetLayoutItem.GetGadget.WebBrowser1
        End Get
    End Property
    <Category(".GadgetCode"), Description("Gadget code is used to identify datasource. So another button gadget can explicitly point out which data is going to be processed. Ex. lanletec://Form?id=ABC&gadget=Grid1 -> send all data of gadget Grid1 to a new form ABC.")>
    Public Property GadgetCode As String
        Get
            Return GadgetLayoutItem.GetGadget._gadgetCode
        End Get
        Set(value As String)
            ' Nothing is turned into an empty string, and no refresh follows, so the new code is
            ' stored on the gadget without redrawing it.
            GadgetLayoutItem.GetGadget()._gadgetCode = Nz(value, String.Empty)
        End Set
    End Property
    <Category(".Title"), Description("The Gadget title")>
    Public Property Title As String
        Get
            Return GadgetLayoutItem.GetGadget._title
        End Get
        Set(value As String)
            ' Same handling as GadgetCode: the title is normalised and stored directly, and the
            ' gadget is not refreshed.
            GadgetLayoutItem.GetGadget()._title = Nz(value, String.Empty)
        End Set
    End Property

    <Category("1.Template"), Description("The Gadget Template"), TypeConverter(GetType(TemplateNameConverter))>
    Public Property Template As String
        Get
            Return GadgetLayoutItem.Template
        End Get
        Set(value As String)
            ' Goes through the base item's setter, which ignores an equal value and otherwise
            ' copies both template and range into the gadget and refreshes it.
            GadgetLayoutItem.Template = value
        End Set
    End Property

    <Category("2.Display Range"), Description("The Gadget Display range"), TypeConverter(GetType(TemplateNameRangeConverter))>
    Public Property DisplayRange As String
        Get
            Return GadgetLayoutItem.DisplayRange
        End Get
        Set(value As String)
            GadgetLayoutItem.DisplayRange = value
        End Set
    End Property
    <Category("3.Appearance"), Description("The Scrollbar")>
    Public Property ShowScrollBars As Boolean
        Get
            Return GadgetLayoutItem.GetGadget.WebBrowser1.ScrollBarsEnabled
        End Get
        Set(value As Boolean)
            ' Writes straight to the WebBrowser control, so the change shows at once and is not
            ' stored in any field of the layout item.
            GadgetLayoutItem.GetGadget.WebBrowser1.ScrollBarsEnabled = value
        End Set
    End Property

    <Category("3.Appearance"), Description("The Gadget border"), DefaultValue(BorderStyles.NoBorder)>
    Public Property BorderStyle As BorderStyles
        Get
            Return GadgetLayoutItem.BorderStyle
        End Get
        Set(value As BorderStyles)
            GadgetLayoutItem.BorderStyle = value
        End Set
    End Property


    Public Overrides Function Clone() As BasePropertyGridObjectWrapper
        Return New ExcelGadgetLayoutItemProperties()
    End Function
End Class
End Namespace
