' velvatix.BO core: DAG as its callers in velvatix.UI use it; members that no job reaches yet say what they are for.

Namespace BO

    Partial Public Class DAG

        Public Sub New()
        End Sub

        Public Shared Function CanAccess(ParamArray args As Object()) As Object
            Throw New NotImplementedException("DAG.CanAccess: can access")
        End Function
    End Class

End Namespace
