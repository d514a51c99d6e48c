' velvatix.BO SQLBuilder: QDInfoList, the query definitions of the data-store table "QD".

Namespace BO.SQLBuilder

    Partial Public Class QDInfoList
        Inherits List(Of QDinfo)

        ''' <summary>A data-store table; one the program ships with (Seed\&lt;name&gt;.xml, plain XML rows) starts from its seed, and one
        ''' written by hand in that plain form is read too.</summary>
        Friend Shared Function Load(pTable As String) As DataTable
            Dim seed = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Seed", pTable & ".xml")
            If Not IO.File.Exists(IO.Path.Combine(StoreSettings.DataFolder, pTable & ".xml")) AndAlso IO.File.Exists(seed) Then
                Dim ds As New DataSet
                ds.ReadXml(seed)
                If ds.Tables.Contains(pTable) Then DataStore.Save(ds.Tables(pTable))
            End If
            Try
                Return DataStore.Load(pTable)
            Catch ex As InvalidOperationException
                ' a table written by hand in the plain form of the seeds (rows without a schema)
                Dim ds As New DataSet
                ds.ReadXml(IO.Path.Combine(StoreSettings.DataFolder, pTable & ".xml"))
                Return If(ds.Tables.Contains(pTable), ds.Tables(pTable), New DataTable(pTable))
            End Try
        End Function

        Friend Shared Function Table() As DataTable
            Dim t = Load("QD")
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
