' velvatix.BO core: Info_Status as its callers in velvatix.UI use it; members that no job reaches yet say what they are for.

Namespace BO

    Public Enum Info_Status
        [Critical] = 0
        [Locked] = 1
        [Normal] = 2
    End Enum

End Namespace
