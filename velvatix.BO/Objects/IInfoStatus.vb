' velvatix.BO core: IInfoStatus as its callers in velvatix.UI use it; members that no job reaches yet say what they are for.

Namespace BO

    Public Interface IInfoStatus
        Property Status As Object
    End Interface

End Namespace
