' velvatix.BO SMS: SMDInfoList as its callers in velvatix.UI use it; members that no job reaches yet say what they are for.

Namespace BO.SMS

    Partial Public Class SMDInfoList
        Inherits List(Of Object)

        Public Sub New()
        End Sub

        Public Shared Function GetSMDInfo(ParamArray args As Object()) As Object
            Throw New NotImplementedException("SMDInfoList.GetSMDInfo: get smdinfo")
        End Function
    End Class

End Namespace
