Imports System.Runtime.CompilerServices

Namespace Extensions
<HideModuleName()> _
Partial Module FormControlExtrension

    ' GetParent is declared once, in FormControlExtrension.vb.

End Module
End Namespace
