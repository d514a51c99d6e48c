Imports velvatix.UI
Imports System.Runtime.CompilerServices

Namespace Global.velvatix
' Create your extensions here
Partial Module ImportCodeExtrension


End Module
End Namespace
