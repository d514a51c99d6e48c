' velvatix.BO HR: ADH as its callers in velvatix.UI use it; members that no job reaches yet say what they are for.

Namespace BO.HR

    Partial Public Class ADH

        Public Sub New()
        End Sub

        Public Sub New(ParamArray args As Object())
            Throw New NotImplementedException("ADH: building a adh from given values")
        End Sub
    End Class

End Namespace
