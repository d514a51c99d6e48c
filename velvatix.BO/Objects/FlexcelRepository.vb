' velvatix.BO core: FlexcelRepository as its callers in velvatix.UI use it; members that no job reaches yet say what they are for.

Namespace BO

    Partial Public Class FlexcelRepository

        Public Sub New()
        End Sub

        Public Sub New(ParamArray args As Object())
            Throw New NotImplementedException("FlexcelRepository: building a flexcel repository from given values")
        End Sub
    End Class

End Namespace
