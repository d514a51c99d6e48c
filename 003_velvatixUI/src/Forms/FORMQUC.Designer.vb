Namespace Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FORMQUC
    Inherits velvatix.UI.UCBase

End Class
End Namespace
