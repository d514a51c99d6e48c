' velvatix.BO Forms: TableRangeInfo as its callers in velvatix.UI use it; members that no job reaches yet say what they are for.

Namespace BO.Forms

    Partial Public Class TableRangeInfo

        Public Sub New()
        End Sub

        Public Property Columns As Object

        Public Property GetColumnInfoDic As Object

        Public Function GetExcelRowIndex(ParamArray args As Object()) As Object
            Throw New NotImplementedException("TableRangeInfo.GetExcelRowIndex: get excel row index")
        End Function

        Public Function GetExcelSampleRowIndex(ParamArray args As Object()) As Object
            Throw New NotImplementedException("TableRangeInfo.GetExcelSampleRowIndex: get excel sample row index")
        End Function

        Public Property Name As Object

        Public Property SheetIdx As Object

        Public Property _data As Object

        Public Property _nameRange As Object
    End Class

End Namespace
