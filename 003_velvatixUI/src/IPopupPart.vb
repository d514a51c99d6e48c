''' <summary>
''' Contract for a popup part that gives a caption, can take focus, and supplies a return command
''' string.
''' </summary>
Public Interface IPopupPart
    ReadOnly Property Caption() As String
    Sub SetFocus()
    ReadOnly Property ReturnUrlCommand() As String
End Interface
