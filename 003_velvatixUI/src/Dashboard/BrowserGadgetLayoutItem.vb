' Layout item that hosts a BrowserGadget and supplies its icon and localized display name.
' GetGadget returns Nothing when the hosted control is some other type.
Imports velvatix.BO
Imports velvatix.BO.Gadget

Namespace Dashboard
Public Class BrowserGadgetLayoutItem
    Inherits GadgetLayoutItem
    Public Function GetGadget() As BrowserGadget
        Dim gg As BrowserGadget = TryCast(controlCore, BrowserGadget)
        Return gg
    End Function

    Protected Overrides Function GetGadgetIcon() As System.Drawing.Image
        Return CType(Localization.ResImg_DX("miscellaneous/language", 16), System.Drawing.Image)
    End Function

    Protected Overrides Function GetGadgetName() As String
        Return Helper.ResStr("Browser Gadget")
    End Function
End Class
End Namespace
