' velvatix.BO core: BOFactory as its callers in velvatix.UI use it; members that no job reaches yet say what they are for.

Namespace BO

    Partial Public Class BOFactory

        Public Sub New()
        End Sub

        Public Sub New(ParamArray args As Object())
            Throw New NotImplementedException("BOFactory: building a bofactory from given values")
        End Sub
    End Class

End Namespace
