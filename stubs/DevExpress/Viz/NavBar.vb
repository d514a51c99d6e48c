' Stand-in for DevExpress.XtraNavBar: a NavBarControl shows its groups' captions, the active one highlighted.
Imports System.ComponentModel

Namespace DevExpress.XtraNavBar

    Public Enum NavBarViewKind
        [Default]
        NavigationPane
    End Enum

    Partial Public Class NavBarGroup
        Inherits Component
        Public Property Caption As String = ""
        Public Property Expanded As Boolean
        Public Property Name As String = ""
    End Class

    Public Class NavBarGroupCollection
        Inherits List(Of NavBarGroup)
        Friend Owner As Control
        Public Overloads Sub AddRange(groups As NavBarGroup())
            MyBase.AddRange(groups)
            Owner?.Invalidate()
        End Sub
    End Class

    Public Class OptionsNavPane
        Public Property ExpandedWidth As Integer
    End Class

    Partial Public Class NavBarControl
        Inherits Control
        Implements ISupportInitialize

        Public Sub New()
            Groups = New NavBarGroupCollection With {.Owner = Me}
        End Sub
        Public ReadOnly Property Groups As NavBarGroupCollection
        Public ReadOnly Property OptionsNavPane As New OptionsNavPane
        Public Property ActiveGroup As NavBarGroup
        ''' <summary>
        ''' PaintStyleKind and OptionsNavPane.ExpandedWidth are stored but never read in this stub,
        ''' which always draws one fixed 26-pixel row per group, unlike DevExpress, where the view
        ''' kind selects the control's look.
        ''' </summary>
        Public Property PaintStyleKind As NavBarViewKind

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            For i = 0 To Groups.Count - 1
                Dim r As New Rectangle(0, i * 26, Width - 1, 25)
                e.Graphics.FillRectangle(If(Groups(i) Is ActiveGroup, SystemBrushes.ControlDark, SystemBrushes.Control), r)
                e.Graphics.DrawRectangle(SystemPens.ControlDarkDark, r)
                e.Graphics.DrawString(Groups(i).Caption, Font, SystemBrushes.ControlText, 6, r.Y + 6)
            Next
        End Sub

        Protected Overrides Sub OnMouseClick(e As MouseEventArgs)
            MyBase.OnMouseClick(e)
            If e.Y \ 26 < Groups.Count Then ActiveGroup = Groups(e.Y \ 26) : Invalidate()
        End Sub

        ''' <summary>
        ''' BeginInit and EndInit are empty in this stub, so nothing is deferred between them,
        ''' unlike DevExpress, where they hold back layout and painting until EndInit.
        ''' </summary>
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

End Namespace
