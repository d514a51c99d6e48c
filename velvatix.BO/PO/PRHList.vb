' velvatix.BO PO: PRHList as its callers in velvatix.UI use it; members that no job reaches yet say what they are for.

Namespace BO.PO

    Partial Public Class PRHList
        Inherits List(Of Object)

        Public Sub New()
        End Sub

        Public Shared Function PostRevision(ParamArray args As Object()) As Object
            Throw New NotImplementedException("PRHList.PostRevision: post revision")
        End Function
    End Class

End Namespace
