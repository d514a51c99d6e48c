' velvatix.BO core: IQueryWorkSheet as its callers in velvatix.UI use it; members that no job reaches yet say what they are for.

Namespace BO

    Public Interface IQueryWorkSheet
        Property IconName As Object
        Property IsolatedFileName As Object
        Function PostRevision(ParamArray args As Object()) As Object
        Function UnlockAll(ParamArray args As Object()) As Object
        Property myFullName As Object
    End Interface

End Namespace
