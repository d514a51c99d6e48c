' velvatix.BO core: RtfReporter as its callers in velvatix.UI use it; members that no job reaches yet say what they are for.

Namespace BO

    Partial Public Class RtfReporter

        Public Sub New()
        End Sub

        Public Shared Function CreateReport(ParamArray args As Object()) As Object
            Throw New NotImplementedException("RtfReporter.CreateReport: create report")
        End Function

        Public Shared Function CreateReportFile(ParamArray args As Object()) As Object
            Throw New NotImplementedException("RtfReporter.CreateReportFile: create report file")
        End Function
    End Class

End Namespace
