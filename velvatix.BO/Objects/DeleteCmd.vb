' velvatix.BO core: DeleteCmd, the "delete" URL command on a data-store table.

Namespace BO

    ''' <summary>Removes records from a data-store table; the table, keys and records are given as for UpdateCmd.InsertUpdate.</summary>
    Partial Public Class DeleteCmd

        Public Sub New()
        End Sub

        ''' <summary>Removes the stored rows with the key values of each record (a record without key value removes nothing);
        ''' returns how many rows were removed.</summary>
        Public Shared Function Delete(pArgs As velvatixCmdArgs) As Integer
            Dim target = TableCommand.FromArgs(pArgs)
            If target.Records.Count = 0 OrElse target.Keys.Count = 0 Then Throw New ArgumentException(String.Format("The command names no record of {0} to delete", target.Table))
            Dim t = target.Load()
            Dim n = 0
            For Each rec In target.Records
                For Each r In target.Find(t, rec)
                    t.Rows.Remove(r)
                    n += 1
                Next
            Next
            If n > 0 Then DataStore.Save(t)
            Return n
        End Function
    End Class

End Namespace
