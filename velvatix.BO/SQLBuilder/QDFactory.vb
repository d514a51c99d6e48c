' velvatix.BO SQLBuilder: QDFactory as its callers in velvatix.UI use it; members that no job reaches yet say what they are for.

Namespace BO.SQLBuilder

    Partial Public Class QDFactory

        Public Sub New()
        End Sub

        Public Shared Function Load_Query(ParamArray args As Object()) As Object
            Throw New NotImplementedException("QDFactory.Load_Query: load query")
        End Function
    End Class

End Namespace
