Imports System.Runtime.CompilerServices

Namespace Extensions
<HideModuleName()> _
Partial Module FormControlExtrension

    ' GetParent lives once, in FormControlExtrension.vb (the Nothing-safe copy; every caller asks for a Control type).

End Module
End Namespace
