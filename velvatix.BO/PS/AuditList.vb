' velvatix.BO PS: AuditList as its callers in velvatix.UI use it; members that no job reaches yet say what they are for.

Namespace BO.PS

    Partial Public Class AuditList
        Inherits List(Of Object)

        Public Sub New()
        End Sub

        Public Shared Function Audit(ParamArray args As Object()) As Object
            Throw New NotImplementedException("AuditList.Audit: audit")
        End Function
    End Class

End Namespace
