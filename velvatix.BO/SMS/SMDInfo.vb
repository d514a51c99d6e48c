' velvatix.BO SMS: SMDInfo as its callers in velvatix.UI use it; members that no job reaches yet say what they are for.

Namespace BO.SMS

    Partial Public Class SMDInfo

        Public Sub New()
        End Sub

        Public Function Run(ParamArray args As Object()) As Object
            Throw New NotImplementedException("SMDInfo.Run: run")
        End Function
    End Class

End Namespace
