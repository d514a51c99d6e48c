' velvatix.BO HR: EPRList as its callers in velvatix.UI use it; members that no job reaches yet say what they are for.

Namespace BO.HR

    Partial Public Class EPRList
        Inherits List(Of Object)

        Public Sub New()
        End Sub

        Public Shared Function Import(ParamArray args As Object()) As Object
            Throw New NotImplementedException("EPRList.Import: import")
        End Function

        Public Property PostRevision As Object
    End Class

End Namespace
