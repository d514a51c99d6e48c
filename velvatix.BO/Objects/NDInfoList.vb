' velvatix.BO core: NDInfoList as its callers in velvatix.UI use it; members that no job reaches yet say what they are for.

Namespace BO

    Partial Public Class NDInfoList
        Inherits List(Of Object)

        Public Sub New()
        End Sub

        Public Shared Function GetNDInfo(ParamArray args As Object()) As Object
            Throw New NotImplementedException("NDInfoList.GetNDInfo: get ndinfo")
        End Function
    End Class

End Namespace
