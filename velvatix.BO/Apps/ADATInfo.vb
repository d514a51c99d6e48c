' velvatix.BO Apps: ADATInfo as its callers in velvatix.UI use it; members that no job reaches yet say what they are for.

Namespace BO.Apps

    Partial Public Class ADATInfo

        Public Sub New()
        End Sub

        Public Sub New(ParamArray args As Object())
            Throw New NotImplementedException("ADATInfo: building a adatinfo from given values")
        End Sub
    End Class

End Namespace
