' velvatix.BO Forms: XlsInfoReader as its callers in velvatix.UI use it; members that no job reaches yet say what they are for.

Namespace BO.Forms

    Partial Public Class XlsInfoReader

        Public Sub New()
        End Sub

        Public Sub New(arg0 As Object, ParamArray args As Object())
            Throw New NotImplementedException("XlsInfoReader: building a xls info reader from given values")
        End Sub

        Public Function GetTableInfos(ParamArray args As Object()) As Object
            Throw New NotImplementedException("XlsInfoReader.GetTableInfos: get table infos")
        End Function

        Public Function ReadCellInfo(ParamArray args As Object()) As Object
            Throw New NotImplementedException("XlsInfoReader.ReadCellInfo: read cell info")
        End Function

        Public Function ReadValidationRange(ParamArray args As Object()) As Object
            Throw New NotImplementedException("XlsInfoReader.ReadValidationRange: read validation range")
        End Function
    End Class

End Namespace
