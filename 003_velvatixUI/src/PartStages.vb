''' <summary>
''' Without a modifier this enum is Friend; an unset value reads as Amend.
''' </summary>
Enum PartStages
    Amend 'just to review or amend
    KeyEntry 'key to enter with limited entries
    Ready 'ready to activecates
End Enum
