' velvatix.BO Apps: ADATInfoList as its callers in velvatix.UI use it; members that no job reaches yet say what they are for.

Namespace BO.Apps

    Partial Public Class ADATInfoList
        Inherits List(Of Object)

        Public Sub New()
        End Sub

        Public Sub New(ParamArray args As Object())
            Throw New NotImplementedException("ADATInfoList: building a adatinfo list from given values")
        End Sub
    End Class

End Namespace
