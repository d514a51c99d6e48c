' Adapts a grid gadget into a dashboard layout item, supplying its toolbox icon, its localized
' display name and typed access to the hosted control.
Imports System.Windows.Forms
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraGrid.Views.Grid
Imports velvatix.BO
Imports velvatix.BO.Gadget
Imports velvatix.UI.Extensions
Imports velvatix.Helper

Namespace Dashboard

Public Class GridGadgetLayoutItem
    Inherits GadgetLayoutItem

    Protected Overrides Function GetGadgetIcon() As Image
        Return BO.ResourceProxy.GetImg("GridLine")
    End Function

    Protected Overrides Function GetGadgetName() As String
        Return SatResourceProxy.ResStr("Grid Gadget")
    End Function

    ''' <summary>
    ''' TryCast returns Nothing instead of throwing when the hosted control is not a GridGadget, so
    ''' callers must expect Nothing.
    ''' </summary>
    Friend Function GetGadget() As GridGadget
        Return TryCast(Me.controlCore, GridGadget)
    End Function
End Class

End Namespace
