' velvatix.BO core: ALOG as its callers in velvatix.UI use it; members that no job reaches yet say what they are for.

Namespace BO

    Partial Public Class ALOG

        Public Sub New()
        End Sub

        Public Sub New(arg0 As Object, ParamArray args As Object())
            Throw New NotImplementedException("ALOG: building a alog from given values")
        End Sub

        Public Shared Function Log(ParamArray args As Object()) As Object
            Throw New NotImplementedException("ALOG.Log: log")
        End Function
    End Class

End Namespace
