' velvatix.BO SO: SOHList as its callers in velvatix.UI use it; members that no job reaches yet say what they are for.

Namespace BO.SO

    Partial Public Class SOHList
        Inherits List(Of Object)

        Public Sub New()
        End Sub

        Public Function PostRevision(ParamArray args As Object()) As Object
            Throw New NotImplementedException("SOHList.PostRevision: post revision")
        End Function
    End Class

End Namespace
