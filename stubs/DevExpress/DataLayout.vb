' Stand-in for DevExpress.XtraDataLayout: a layout control bound to a data source (the source is kept for the
' editors the form binds itself).
Imports System.Windows.Forms

Namespace DevExpress.XtraDataLayout
    Partial Public Class DataLayoutControl
        Inherits XtraLayout.LayoutControl
        Public Property DataSource As Object
    End Class
End Namespace
