Imports DevExpress.XtraEditors

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UCBase : Inherits DevExpress.XtraEditors.XtraUserControl

End Class
