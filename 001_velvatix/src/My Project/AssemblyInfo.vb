Imports System.Runtime.CompilerServices

' The tests drive the forms through their designer controls (Friend).
<Assembly: InternalsVisibleTo("velvatix.Tests")>
