Imports System.Runtime.CompilerServices

' The tests drive the forms through their designer controls (Friend).
<Assembly: InternalsVisibleTo("velvatix.Tests")>
' The program's name, which its message boxes show as their title (Application.ProductName).
<Assembly: System.Reflection.AssemblyProduct("velvatix")>
