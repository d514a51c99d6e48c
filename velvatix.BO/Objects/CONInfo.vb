' velvatix.BO core: CONInfo as its callers in velvatix.UI use it; members that no job reaches yet say what they are for.

Namespace BO

    Partial Public Class CONInfo

        Public Sub New()
        End Sub

        Public Shared Function Get_Connection(ParamArray args As Object()) As Object
            Throw New NotImplementedException("CONInfo.Get_Connection: get connection")
        End Function
    End Class

End Namespace
