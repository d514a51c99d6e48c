''' <summary>An item of a lookup list: its code and its description.</summary>
Public Interface IInfo
    ReadOnly Property Code As String
    ReadOnly Property Description As String
End Interface
