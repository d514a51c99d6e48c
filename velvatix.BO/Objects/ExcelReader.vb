' velvatix.BO core: ExcelReader as its callers in velvatix.UI use it; members that no job reaches yet say what they are for.

Namespace BO

    Partial Public Class ExcelReader

        Public Sub New()
        End Sub

        Public Sub New(arg0 As Object, ParamArray args As Object())
            Throw New NotImplementedException("ExcelReader: building a excel reader from given values")
        End Sub

        Public Property GetMapDataGroup As Object

        Public Function GetMapFields(ParamArray args As Object()) As Object
            Throw New NotImplementedException("ExcelReader.GetMapFields: get map fields")
        End Function

        Public Property GetNameInfos As List(Of Object)

        Public Function GetNameInfos_FormControl(ParamArray args As Object()) As Object
            Throw New NotImplementedException("ExcelReader.GetNameInfos_FormControl: get name infos form control")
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

        Public Function ReadToDictionary_LowerCaseNameRange(ParamArray args As Object()) As Object
            Throw New NotImplementedException("ExcelReader.ReadToDictionary_LowerCaseNameRange: read to dictionary lower case name range")
        End Function

        Public Property _burnDownFormula As Object

        Public Property _readHtmlText As Object
    End Class

End Namespace
