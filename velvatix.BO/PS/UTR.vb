' velvatix.BO PS: UTR as its callers in velvatix.UI use it; members that no job reaches yet say what they are for.

Namespace BO.PS

    Partial Public Class UTR

        Public Sub New()
        End Sub

        Public Shared Function WriteActivityEvent(ParamArray args As Object()) As Object
            Throw New NotImplementedException("UTR.WriteActivityEvent: write activity event")
        End Function
    End Class

End Namespace
