' velvatix.BO core: ObjectStatus as its callers in velvatix.UI use it; members that no job reaches yet say what they are for.

Namespace BO

    Public Enum ObjectStatus
        [Active] = 0
        [Inactive] = 1
    End Enum

End Namespace
