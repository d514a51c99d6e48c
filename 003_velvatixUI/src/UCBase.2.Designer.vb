Imports DevExpress.XtraEditors

Partial Class UCBase : Inherits DevExpress.XtraEditors.XtraUserControl

End Class
