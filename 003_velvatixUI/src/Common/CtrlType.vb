''' <summary>The kind of editor a form cell is converted to (from its validation list / cell type).</summary>
Public Enum CtrlType
    None = 0
    CheckBox = 1
    RADIO = 2
    Progress = 3
    PICTURE = 4
    LINK = 5
    BUTTON = 6
    COMBO = 7
    PUSHBUTTON = 8
    UNDEFINED = 9
    LABEL = 10
End Enum
