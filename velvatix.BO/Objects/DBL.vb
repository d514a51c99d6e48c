' velvatix.BO core: DBL, the dashboard links kept as tiles (data-store table "DBL", keyed by Code).

Namespace BO

    Partial Public Class DBL

        Public Sub New()
        End Sub

        ''' <summary>Deletes the dashboard link with that code (nothing when there is none).</summary>
        Public Shared Sub DeleteDBL(pCode As String)
            Dim _t As DataTable = DataStore.Load("DBL")
            If Not _t.Columns.Contains("Code") Then Exit Sub
            For Each _row In _t.AsEnumerable().Where(Function(r) Convert.ToString(r("Code")) = pCode).ToList()
                _t.Rows.Remove(_row)
            Next
            DataStore.Save(_t)
        End Sub
    End Class

End Namespace
