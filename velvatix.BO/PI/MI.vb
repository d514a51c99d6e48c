' velvatix.BO PI: MI as its callers in velvatix.UI use it; members that no job reaches yet say what they are for.

Namespace BO.PI

    Partial Public Class MI

        Public Sub New()
        End Sub

        Public Sub New(ParamArray args As Object())
            Throw New NotImplementedException("MI: building a mi from given values")
        End Sub
    End Class

End Namespace
