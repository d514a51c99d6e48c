' Stands in for DevExpress.XtraEditors.TextEdit (extra part for NewAuditFileDialog's password boxes): a password
' character set on the editor's properties masks what is typed.
Namespace DevExpress.XtraEditors
    Partial Public Class TextEdit
        Protected Overrides Sub OnCreateControl()
            If Properties.PasswordChar <> Nothing Then Box.PasswordChar = Properties.PasswordChar
            MyBase.OnCreateControl()
        End Sub
    End Class
End Namespace
