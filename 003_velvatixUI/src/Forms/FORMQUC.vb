' Declares an empty form control in the Forms namespace that only inherits UCBase.
Namespace Forms
Public Class FORMQUC
    Inherits UCBase
End Class

End Namespace
