' velvatix.BO SQLBuilder: QD as its callers in velvatix.UI use it; members that no job reaches yet say what they are for.

Namespace BO.SQLBuilder

    Partial Public Class QD

        Public Sub New()
        End Sub

        Public Sub New(ParamArray args As Object())
            Throw New NotImplementedException("QD: building a qd from given values")
        End Sub
    End Class

End Namespace
