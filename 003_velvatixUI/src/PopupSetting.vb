''' <summary>
''' Holds a popup's width, height and layout text, with no logic of its own.
''' </summary>
Public Class PopupSetting
    Public Property Width As Int32
    Public Property Height As Int32
    Public Property Layout As String
End Class
