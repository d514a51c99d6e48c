' velvatix.BO core: DataSetFactory, the data a report runs on when it has none of its own.

Namespace BO

    Partial Public Class DataSetFactory

        Public Sub New()
        End Sub

        ''' <summary>
        ''' The dataset of a report that takes no data (a template of variables and formulas only): one table "Fake" with
        ''' one empty record, so a report runs its template once.
        ''' </summary>
        Public Shared Function GetFakeDataset() As List(Of DataTable)
            Dim t As New DataTable("Fake")
            t.Columns.Add("Fake")
            t.Rows.Add(String.Empty)
            Return New List(Of DataTable) From {t}
        End Function
    End Class

End Namespace
