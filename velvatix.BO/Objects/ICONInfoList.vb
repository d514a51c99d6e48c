' velvatix.BO core: ICONInfoList as its callers in velvatix.UI use it; members that no job reaches yet say what they are for.

Namespace BO

    Partial Public Class ICONInfoList
        Inherits List(Of Object)

        Public Sub New()
        End Sub

        Public Shared Function GetICONs_ByColumnName(ParamArray args As Object()) As Object
            Throw New NotImplementedException("ICONInfoList.GetICONs_ByColumnName: get icons by column name")
        End Function
    End Class

End Namespace
