Imports velvatix.Helper

Namespace WF
''' <summary>
''' UCBase resolves from the enclosing velvatix.UI namespace; keep it matching the designer partial.
''' </summary>
Public Class WFTQUC
    Inherits UCBase

End Class
End Namespace
