' velvatix.BO core: PFAInfoList as its callers in velvatix.UI use it; members that no job reaches yet say what they are for.

Namespace BO

    Partial Public Class PFAInfoList
        Inherits List(Of Object)

        Public Sub New()
        End Sub

        Public Shared Function ContainsCode(ParamArray args As Object()) As Object
            Throw New NotImplementedException("PFAInfoList.ContainsCode: contains code")
        End Function
    End Class

End Namespace
