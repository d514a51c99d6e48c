' velvatix.BO core: DAG, the data access groups: which entries a user may reach.

Namespace BO

    Partial Public Class DAG

        Public Sub New()
        End Sub

        ''' <summary>Whether the current user reaches an entry of data access group pDAG: an entry without a group is
        ''' open to all, else the user's group (table USR: UserCode, DAG) must be that group.</summary>
        Public Shared Function CanAccess(pDAG As String) As Boolean
            If String.IsNullOrEmpty(pDAG) Then Return True
            Dim _t As DataTable = DataStore.Load("USR")
            If Not _t.Columns.Contains("UserCode") OrElse Not _t.Columns.Contains("DAG") Then Return False
            Dim _user As String = Helper.Context.velvatixContext.CurrentUserCode
            Return _t.AsEnumerable().Any(Function(r) String.Equals(Convert.ToString(r("UserCode")), _user, StringComparison.OrdinalIgnoreCase) AndAlso
                                                     String.Equals(Convert.ToString(r("DAG")), pDAG, StringComparison.OrdinalIgnoreCase))
        End Function
    End Class

End Namespace
