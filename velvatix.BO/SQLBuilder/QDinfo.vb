' velvatix.BO SQLBuilder: QDinfo, a query definition's entry in the list of queries.

Namespace BO.SQLBuilder

    Partial Public Class QDinfo
        Public Property QdId As String = String.Empty
        Public Property Description As String = String.Empty
        Public Property DAG As String = String.Empty
    End Class

End Namespace
