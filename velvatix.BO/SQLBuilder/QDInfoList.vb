' velvatix.BO SQLBuilder: QDInfoList, the query definitions of the data-store table "QD".

Namespace BO.SQLBuilder

    Partial Public Class QDInfoList
        Inherits List(Of QDinfo)

        Friend Shared Function Table() As DataTable
            Dim t = DataStore.Load("QD")
            For Each c In {"QdId", "Descriptn", "DAG", "Source", "Columns", "Filters"}
                If Not t.Columns.Contains(c) Then t.Columns.Add(c)
            Next
            Return t
        End Function

        ''' <summary>True when the query exists; its entry is given back.</summary>
        Public Shared Function ContainsCode(pQdId As String, ByRef pInfo As QDinfo) As Boolean
            Dim q = QD.GetQD(pQdId)
            pInfo = If(q Is Nothing, Nothing, New QDinfo With {.QdId = q.QdId, .Description = q.Description, .DAG = q.DAG})
            Return q IsNot Nothing
        End Function
    End Class

End Namespace
