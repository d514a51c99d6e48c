' Hosts a banded grid gadget in a dashboard layout, supplying its icon and localized name and
' exposing the find-panel and navigator flags. GetGadget casts the hosted control, and both
' properties read and write that gadget's fields directly. When the hosted control is not a
' BandGridGadget, the getters report False and the setters do nothing.
Imports System.Drawing
Imports DevExpress.Utils
Imports DevExpress.XtraGrid.Columns
Imports velvatix.BO
Imports velvatix.BO.Gadget

Namespace Dashboard
Public Class BandGridGadgetLayoutItem
    Inherits GadgetLayoutItem
    Protected Overrides Function GetGadgetIcon() As System.Drawing.Image
        Return ResourceProxy.GetImg("ColumnHeader", Nothing)
    End Function

    Protected Overrides Function GetGadgetName() As String
        Return Helper.ResStr("BandGrid Gadget")
    End Function

    Friend Function GetGadget() As BandGridGadget
        ' TryCast yields Nothing instead of throwing when the hosted control is some other gadget
        ' type, and callers check for that.
        Dim gg As BandGridGadget = TryCast(controlCore, BandGridGadget)
        Return gg
    End Function
    Public Property ShowFindPanel As Boolean
        Get
            Dim gd As BandGridGadget = GetGadget()
            If gd Is Nothing Then Return False
            Return gd._ShowFindPanel
        End Get
        Set(ByVal value As Boolean)
            Dim gd As BandGridGadget = GetGadget()
            If Not (gd Is Nothing) Then
                ' Setting the value it already holds returns early, so only a real change is
                ' written.
                If gd._ShowFindPanel = value Then Return
                gd._ShowFindPanel = value
            End If
        End Set
    End Property
    Public Property ShowNavigator As Boolean
        Get
            Dim gd As BandGridGadget = GetGadget()
            If gd Is Nothing Then Return False
            Return gd._ShowNavigator
        End Get
        Set(ByVal value As Boolean)
            Dim gd As BandGridGadget = GetGadget()
            If Not (gd Is Nothing) Then
                If gd._ShowNavigator = value Then Return
                gd._ShowNavigator = value
            End If
        End Set
    End Property
End Class
End Namespace
