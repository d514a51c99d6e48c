' Declares a form whose Load handler is empty, so loading it runs no extra code.
Imports Csla
Imports DevExpress.Map.Native
Imports DevExpress.XtraVerticalGrid
Public Class XtraForm1

    Private Sub XtraForm1_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load

    End Sub

End Class
