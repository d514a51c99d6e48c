' Property-grid wrapper that exposes a browser gadget's code, title and URL, plus the live
' WebBrowser control. Each property reaches the gadget through the wrapped layout item and writes
' its fields directly. Null text is stored as empty.
Imports System.Drawing
Imports System.ComponentModel
Imports velvatix.Helper

Namespace Dashboard
Public Class BrowserGadgetLayoutItemProperties

    Inherits DevExpress.XtraLayout.BasePropertyGridObjectWrapper

    ''' <summary>
    ''' Hidden from the property grid; it is only the route the other properties use to reach the
    ''' gadget.
    ''' </summary>
    <Browsable(False)>
    Public ReadOnly Property GadgetLayoutItem() As BrowserGadgetLayoutItem
        Get
            Return TryCast(WrappedObject, BrowserGadgetLayoutItem)
        End Get
    End Property

    <Category("9.WinExplorer View")>
    Public ReadOnly Property Browser() As WebBrowser
        Get
            Dim gl As BrowserGadgetLayoutItem = TryCast(WrappedObject, BrowserGadgetLayoutItem)
            ' Only Browser checks for a missing layout item and returns Nothing; the other
            ' properties dereference GadgetLayoutItem directly.
            If (gl IsNot Nothing) Then
                Return gl.GetGadget().WebBrowser1
            End If
            Return Nothing
        End Get
    End Property

    <Category(".GadgetCode")>
    <Description("Gadget code is used to identify datasource. So another button gadget can explicitly point out which data is going to be processed. Ex. phoebus://Form?id=ABC&gadget=Grid1 -> send all data of gadget Grid1 to a new form ABC.")>
    Public Property GadgetCode() As String
        Get
            Return Me.GadgetLayoutItem.GetGadget()._gadgetCode
        End Get
        Set(ByVal value As String)
            Me.GadgetLayoutItem.GetGadget()._gadgetCode = Helper.Nz(value, String.Empty)
        End Set
    End Property

    <Description("The Gadget title")>
    <Category(".Title")>
    Public Property Title() As String
        Get
            Return GadgetLayoutItem.GetGadget()._title
        End Get
        Set(ByVal value As String)
            GadgetLayoutItem.GetGadget()._title = Helper.Nz(value, String.Empty)
        End Set
    End Property

    <Category("1.URL")>
    Public Property URL() As String
        Get
            Return GadgetLayoutItem.GetGadget()._url
        End Get
        Set(ByVal value As String)
            value = Helper.Nz(value, String.Empty)
            ' Only stores the URL; the page changes on the next LoadGadget or RefreshGadget call,
            ' which navigate to _url.
            GadgetLayoutItem.GetGadget()._url = value
        End Set
    End Property


    Public Overrides Function Clone() As DevExpress.XtraLayout.BasePropertyGridObjectWrapper
        ' Returns a fresh wrapper with no wrapped object, as the banded grid properties class
        ' does.
        Return New BrowserGadgetLayoutItemProperties
    End Function

End Class
End Namespace
