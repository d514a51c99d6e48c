' velvatix.BO core: FlexcelRepository as its callers in velvatix.UI use it; members that no job reaches yet say what they are for.

Namespace BO

    Partial Public Class FlexcelRepository

        Public Sub New()
        End Sub

        Public Shared Function CreateTemplateIfNotExists(ParamArray args As Object()) As Object
            Throw New NotImplementedException("FlexcelRepository.CreateTemplateIfNotExists: create template if not exists")
        End Function

        Public Shared Function GetReportFileName(ParamArray args As Object()) As Object
            Throw New NotImplementedException("FlexcelRepository.GetReportFileName: get report file name")
        End Function

        Public Shared Function GetReportFileNameWithTimeStamp(ParamArray args As Object()) As Object
            Throw New NotImplementedException("FlexcelRepository.GetReportFileNameWithTimeStamp: get report file name with time stamp")
        End Function

        Public Shared Function GetReportHtmFileNameWithTimeStamp(ParamArray args As Object()) As Object
            Throw New NotImplementedException("FlexcelRepository.GetReportHtmFileNameWithTimeStamp: get report htm file name with time stamp")
        End Function

        Public Shared Function GetTemplateName(ParamArray args As Object()) As Object
            Throw New NotImplementedException("FlexcelRepository.GetTemplateName: get template name")
        End Function
    End Class

End Namespace
