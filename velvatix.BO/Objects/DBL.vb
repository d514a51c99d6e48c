' velvatix.BO core: DBL as its callers in velvatix.UI use it; members that no job reaches yet say what they are for.

Namespace BO

    Partial Public Class DBL

        Public Sub New()
        End Sub

        Public Shared Function DeleteDBL(ParamArray args As Object()) As Object
            Throw New NotImplementedException("DBL.DeleteDBL: delete dbl")
        End Function
    End Class

End Namespace
