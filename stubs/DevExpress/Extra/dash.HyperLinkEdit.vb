' Stands in for DevExpress.XtraEditors.HyperLinkEdit (extra part for the dashboard's link gadget): a see-through
' background (the gadget's designer sets Color.Transparent) is left to the parent, as a text box cannot show it.
Namespace DevExpress.XtraEditors
    Partial Public Class HyperLinkEdit
        Protected Overrides Sub ShowValue()
            Dim _back = Properties.Appearance.BackColor
            If _back.IsEmpty OrElse _back.A = 255 Then
                MyBase.ShowValue()
                Return
            End If
            Properties.Appearance.BackColor = Color.Empty
            Try
                MyBase.ShowValue()
            Finally
                Properties.Appearance.BackColor = _back
            End Try
        End Sub
    End Class
End Namespace
