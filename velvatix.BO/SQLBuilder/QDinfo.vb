' velvatix.BO SQLBuilder: QDinfo as its callers in velvatix.UI use it; members that no job reaches yet say what they are for.

Namespace BO.SQLBuilder

    Partial Public Class QDinfo

        Public Sub New()
        End Sub

        Public Sub New(arg0 As Object, ParamArray args As Object())
            Throw New NotImplementedException("QDinfo: building a qdinfo from given values")
        End Sub
    End Class

End Namespace
