' velvatix.BO core: ALOGInfoList, the activity log entries of a category, for the audit report.

Namespace BO

    ''' <summary>The activity log entries (ALOG, see ALOG.Log) of one category, e.g. an object type whose commands log there.</summary>
    Partial Public Class ALOGInfoList
        Inherits List(Of DataRow)

        Public Sub New()
        End Sub

        Public Property Category As String = String.Empty

        Public Shared Function GetLogForCategory(pCategory As String) As ALOGInfoList
            Dim l As New ALOGInfoList With {.Category = pCategory}
            Dim t = DataStore.Load("ALOG")
            If t.Columns.Contains("Category") Then
                l.AddRange(t.Rows.Cast(Of DataRow)().Where(Function(r) String.Equals(Convert.ToString(r("Category")), pCategory, StringComparison.OrdinalIgnoreCase)))
            End If
            Return l
        End Function

        ''' <summary>The audit report's data: a header table (Category, Entries, ReportDate, UserCode), then the entries
        ''' (table "ALOG") when there are any.</summary>
        Public Function GetMyReportDataset() As List(Of DataTable)
            Dim head As New DataTable("Header")
            For Each c In {"Category", "Entries", "ReportDate", "UserCode"}
                head.Columns.Add(c)
            Next
            head.Rows.Add(Category, Count, Date.Now.ToString("s"), Helper.Context.velvatixContext.CurrentUserCode)
            Dim res As New List(Of DataTable) From {head}
            If Count > 0 Then
                Dim t = Me(0).Table.Clone()
                For Each r In Me
                    t.ImportRow(r)
                Next
                res.Add(t)
            End If
            Return res
        End Function
    End Class

End Namespace
