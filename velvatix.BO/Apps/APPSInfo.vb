' velvatix.BO Apps: APPSInfo as its callers in velvatix.UI use it; members that no job reaches yet say what they are for.

Namespace BO.Apps

    Partial Public Class APPSInfo

        Public Sub New()
        End Sub

        Public Sub New(ParamArray args As Object())
            Throw New NotImplementedException("APPSInfo: building a appsinfo from given values")
        End Sub
    End Class

End Namespace
