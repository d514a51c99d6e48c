Namespace WF
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class WFTQUC
    Inherits velvatix.UI.UCBase

End Class
End Namespace
