' velvatix.BO core: ALOGInfoList as its callers in velvatix.UI use it; members that no job reaches yet say what they are for.

Namespace BO

    Partial Public Class ALOGInfoList
        Inherits List(Of Object)

        Public Sub New()
        End Sub

        Public Shared Function GetLogForCategory(ParamArray args As Object()) As Object
            Throw New NotImplementedException("ALOGInfoList.GetLogForCategory: get log for category")
        End Function
    End Class

End Namespace
