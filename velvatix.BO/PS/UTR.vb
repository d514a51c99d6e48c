' velvatix.BO PS: UTR, the user activity trail (which user opened which function, when).

Namespace BO.PS

    ''' <summary>The user activity trail: one row of data-store table "UTR" per event.</summary>
    Partial Public Class UTR

        Public Sub New()
        End Sub

        ''' <summary>Writes an event: the user, the activity (e.g. the title of the part opened), a reference and a
        ''' remark, with the time it happened.</summary>
        Public Shared Sub WriteActivityEvent(pUserCode As String, pActivity As String, pRefNo As String, pRemark As String)
            Dim _t As DataTable = DataStore.Load("UTR")
            For Each _c In {"EventTime", "UserCode", "Activity", "RefNo", "Remark"}
                If Not _t.Columns.Contains(_c) Then _t.Columns.Add(_c)
            Next
            _t.Rows.Add(Date.Now.ToString("s"), pUserCode, pActivity, pRefNo, pRemark)
            DataStore.Save(_t)
        End Sub
    End Class

End Namespace
