' Stands in for DevExpress.XtraEditors.ButtonEdit (extra part for the form editors): buttons added to or removed from
' its properties after the value was shown (a lookup's GO, Plus, calendar) show when the editor is laid out.
Namespace DevExpress.XtraEditors
    Partial Public Class ButtonEdit
        Protected Overrides Sub OnLayout(levent As LayoutEventArgs)
            ' (the base constructor lays the editor out before this one has made its button panel)
            If _buttonPanel IsNot Nothing Then RebuildButtons()
            MyBase.OnLayout(levent)
        End Sub
    End Class
End Namespace
