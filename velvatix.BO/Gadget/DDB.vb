' velvatix.BO Gadget: DDB as its callers in velvatix.UI use it; members that no job reaches yet say what they are for.

Namespace BO.Gadget

    Partial Public Class DDB

        Public Sub New()
        End Sub

        Public Sub New(ParamArray args As Object())
            Throw New NotImplementedException("DDB: building a ddb from given values")
        End Sub
    End Class

End Namespace
