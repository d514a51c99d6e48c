' velvatix.BO Gadget: DDBInfo as its callers in velvatix.UI use it; members that no job reaches yet say what they are for.

Namespace BO.Gadget

    Partial Public Class DDBInfo

        Public Sub New()
        End Sub

        Public Sub New(arg0 As Object, ParamArray args As Object())
            Throw New NotImplementedException("DDBInfo: building a ddbinfo from given values")
        End Sub
    End Class

End Namespace
