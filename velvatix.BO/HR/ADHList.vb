' velvatix.BO HR: ADHList as its callers in velvatix.UI use it; members that no job reaches yet say what they are for.

Namespace BO.HR

    Partial Public Class ADHList
        Inherits List(Of Object)

        Public Sub New()
        End Sub

        Public Sub New(ParamArray args As Object())
            Throw New NotImplementedException("ADHList: building a adhlist from given values")
        End Sub
    End Class

End Namespace
