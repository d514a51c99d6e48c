' velvatix.BO core: ExcelReader as its callers in velvatix.UI use it; members that no job reaches yet say what they are for.

Namespace BO

    Partial Public Class ExcelReader

        Public Sub New()
        End Sub

        Public Sub New(ParamArray args As Object())
            Throw New NotImplementedException("ExcelReader: building a excel reader from given values")
        End Sub

        Public Property GetMapDataGroup As Object

        Public Function GetMapFields(ParamArray args As Object()) As Object
            Throw New NotImplementedException("ExcelReader.GetMapFields: get map fields")
        End Function

        Public Function ReadExcelRange(ParamArray args As Object()) As Object
            Throw New NotImplementedException("ExcelReader.ReadExcelRange: read excel range")
        End Function

        Public Function ReadMappingRanges(ParamArray args As Object()) As Object
            Throw New NotImplementedException("ExcelReader.ReadMappingRanges: read mapping ranges")
        End Function

        Public Function ReadToDataTable(ParamArray args As Object()) As Object
            Throw New NotImplementedException("ExcelReader.ReadToDataTable: read to data table")
        End Function

        Public Function ReadToDictionary(ParamArray args As Object()) As Object
            Throw New NotImplementedException("ExcelReader.ReadToDictionary: read to dictionary")
        End Function
    End Class

End Namespace
