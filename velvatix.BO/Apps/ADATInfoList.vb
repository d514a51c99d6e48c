' velvatix.BO Apps: ADATInfoList as its callers in velvatix.UI use it; members that no job reaches yet say what they are for.

Namespace BO.Apps

    Partial Public Class ADATInfoList
        Inherits List(Of Object)

        Public Sub New()
        End Sub

        Public Shared Function GetADATInfo(ParamArray args As Object()) As Object
            Throw New NotImplementedException("ADATInfoList.GetADATInfo: get adatinfo")
        End Function

        Public Shared Function GetADATInfoList(ParamArray args As Object()) As List(Of Object)
            Throw New NotImplementedException("ADATInfoList.GetADATInfoList: get adatinfo list")
        End Function

        Public Shared Function InvalidateCache(ParamArray args As Object()) As Object
            Throw New NotImplementedException("ADATInfoList.InvalidateCache: invalidate cache")
        End Function
    End Class

End Namespace
