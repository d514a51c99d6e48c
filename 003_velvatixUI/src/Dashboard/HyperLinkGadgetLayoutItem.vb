Namespace Dashboard
''' <summary>
''' Lays out a hyperlink gadget: it returns its controlCore as a HyperLinkGadget, and overrides the
''' base class hooks to give a gray "other/hyperlink" icon and a resource-looked-up display name.
''' </summary>
Public Class HyperLinkGadgetLayoutItem
    Inherits GadgetLayoutItem
    Public Function GetGadget() As HyperLinkGadget
        ' Gives Nothing when the hosted control is not a HyperLinkGadget.
        Return TryCast(Me.controlCore, HyperLinkGadget)

    End Function
    Protected Overrides Function GetGadgetIcon() As System.Drawing.Image
        Return Localization.ResImg_DX_Gray("other/hyperlink", 16)
    End Function

    Protected Overrides Function GetGadgetName() As String
        Return Helper.SatResourceProxy.ResStr("HyperLink Gadget")
    End Function
End Class
End Namespace
