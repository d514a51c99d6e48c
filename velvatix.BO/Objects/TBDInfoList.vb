' velvatix.BO core: TBDInfoList as its callers in velvatix.UI use it; members that no job reaches yet say what they are for.

Namespace BO

    Partial Public Class TBDInfoList
        Inherits List(Of Object)

        Public Sub New()
        End Sub

        Public Shared Function GetDescription(ParamArray args As Object()) As Object
            Throw New NotImplementedException("TBDInfoList.GetDescription: get description")
        End Function
    End Class

End Namespace
