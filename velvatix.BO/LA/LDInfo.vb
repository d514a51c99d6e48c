' velvatix.BO LA: LDInfo as its callers in velvatix.UI use it; members that no job reaches yet say what they are for.

Namespace BO.LA

    Partial Public Class LDInfo

        Public Sub New()
        End Sub

        Public Shared Function GetLDInfo(ParamArray args As Object()) As Object
            Throw New NotImplementedException("LDInfo.GetLDInfo: get ldinfo")
        End Function
    End Class

End Namespace
