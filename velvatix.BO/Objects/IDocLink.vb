' velvatix.BO core: IDocLink as its callers in velvatix.UI use it; members that no job reaches yet say what they are for.

Namespace BO

    Public Interface IDocLink
        Property Get_DOL_Reference As Object
        Property Get_TransType As Object
    End Interface

End Namespace
