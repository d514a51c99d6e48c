' velvatix.BO core: FlexelReporter as its callers in velvatix.UI use it; members that no job reaches yet say what they are for.

Namespace BO

    Partial Public Class FlexelReporter

        Public Sub New()
        End Sub

        Public Sub New(arg0 As Object, ParamArray args As Object())
            Throw New NotImplementedException("FlexelReporter: building a flexel reporter from given values")
        End Sub

        Public Shared Function ConvertNavigationTag2Hyperlink(ParamArray args As Object()) As Object
            Throw New NotImplementedException("FlexelReporter.ConvertNavigationTag2Hyperlink: convert navigation tag2 hyperlink")
        End Function

        Public Shared Function ConvertXLBFormula2Value(ParamArray args As Object()) As Object
            Throw New NotImplementedException("FlexelReporter.ConvertXLBFormula2Value: convert xlbformula2 value")
        End Function

        Public Shared Function ConvertXLBFormular2Hyperlink(ParamArray args As Object()) As Object
            Throw New NotImplementedException("FlexelReporter.ConvertXLBFormular2Hyperlink: convert xlbformular2 hyperlink")
        End Function

        Public Shared Function CreateReport(ParamArray args As Object()) As Object
            Throw New NotImplementedException("FlexelReporter.CreateReport: create report")
        End Function

        Public Shared Function CreateReportFile(ParamArray args As Object()) As Object
            Throw New NotImplementedException("FlexelReporter.CreateReportFile: create report file")
        End Function

        Public Shared Function CreateReportInMemory(ParamArray args As Object()) As Object
            Throw New NotImplementedException("FlexelReporter.CreateReportInMemory: create report in memory")
        End Function

        Public Shared Function GetDesignTimeVariables(ParamArray args As Object()) As Object
            Throw New NotImplementedException("FlexelReporter.GetDesignTimeVariables: get design time variables")
        End Function

        Public Shared Function QD2Datatable(ParamArray args As Object()) As Object
            Throw New NotImplementedException("FlexelReporter.QD2Datatable: qd2 datatable")
        End Function

        Public Shared Function Tag2QD(ParamArray args As Object()) As Object
            Throw New NotImplementedException("FlexelReporter.Tag2QD: tag2 qd")
        End Function

        Public Shared Property _XLSX As Object
    End Class

End Namespace
