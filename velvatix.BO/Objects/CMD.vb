' velvatix.BO core: CMD as its callers in velvatix.UI use it; members that no job reaches yet say what they are for.

Namespace BO

    Partial Public Class CMD

        Public Sub New()
        End Sub

        Public Sub New(arg0 As Object, ParamArray args As Object())
            Throw New NotImplementedException("CMD: building a cmd from given values")
        End Sub
    End Class

End Namespace
