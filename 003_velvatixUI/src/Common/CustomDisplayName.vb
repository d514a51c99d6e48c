Imports System.ComponentModel

''' <summary>The caption a property shows under in the property grids of the layout customization (a display name).</summary>
<AttributeUsage(AttributeTargets.Property Or AttributeTargets.Field Or AttributeTargets.Method Or AttributeTargets.Class)>
Public Class CustomDisplayName
    Inherits DisplayNameAttribute

    Public Sub New(displayName As String)
        MyBase.New(displayName)
    End Sub
End Class
