' velvatix.BO core: IGenPartObject as its callers in velvatix.UI use it; members that no job reaches yet say what they are for.

Namespace BO

    Public Interface IGenPartObject
        Property myCommands As Object
    End Interface

End Namespace
