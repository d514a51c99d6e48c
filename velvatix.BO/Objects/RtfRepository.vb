' velvatix.BO core: RtfRepository as its callers in velvatix.UI use it; members that no job reaches yet say what they are for.

Namespace BO

    Partial Public Class RtfRepository

        Public Sub New()
        End Sub

        Public Shared Function GetReportFileName(ParamArray args As Object()) As Object
            Throw New NotImplementedException("RtfRepository.GetReportFileName: get report file name")
        End Function
    End Class

End Namespace
