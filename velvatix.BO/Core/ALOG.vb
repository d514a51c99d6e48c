Namespace BO

    ''' <summary>The activity log (table "ALOG"): who did what, when, on which subject.</summary>
    Public NotInheritable Class ALOG
        Private Sub New()
        End Sub

        ''' <summary>Adds an entry: the subject (a text, or an object written as its values), category, text and action.</summary>
        Public Shared Sub Log(pSubject As Object, pCategory As String, pText As String, pAction As Object)
            Dim t = DataStore.Load("ALOG")
            For Each c In {"Time", "UserCode", "Subject", "Category", "Text", "Action"}
                If Not t.Columns.Contains(c) Then t.Columns.Add(c)
            Next
            Dim subject = If(TypeOf pSubject Is String, CStr(pSubject), String.Join(";", BOFactory.Obj2Dictionary(pSubject).Select(Function(kv) kv.Key & "=" & kv.Value)))
            t.Rows.Add(Date.Now.ToString("s"), Helper.Context.velvatixContext.CurrentUserCode, subject, pCategory, pText, Convert.ToString(pAction))
            DataStore.Save(t)
        End Sub
    End Class

End Namespace
