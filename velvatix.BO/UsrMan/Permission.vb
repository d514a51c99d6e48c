Imports velvatix.BO
Imports velvatix.Helper.Context

Namespace UsrMan

    ''' <summary>What a user may open and run: parts, actions and commands are known by a security key
    ''' ("velvatix.BO.PS.VOCA", "velvatix.BO.LA.J.Post", "&lt;part key&gt;.&lt;action&gt;").</summary>
    ''' <remarks>
    ''' The rules are the rows of the table USRPERM in the data store (USRPERM.xml in the data folder), columns
    ''' UserCode, SecurityKey and Granted (Y or N):
    ''' - UserCode is a user's code (velvatixContext.CurrentUserCode) or "*" for every user; a user's own rows come
    '''   before the rows for every user.
    ''' - SecurityKey is a key, or a key ending in "*" for all keys it begins with ("velvatix.BO.LA.*", "*").
    ''' - The most precise key wins: the exact key, else the longest matching "...*" key.
    ''' A user is granted every key that no rule refuses: a new user with no row may open every part. To take a part
    ''' away, add a row (user or "*", its key, "N"); to give it back to one user while "*" refuses it, add a row for
    ''' that user with "Y".
    ''' </remarks>
    Public NotInheritable Class Permission
        Public Const TableName As String = "USRPERM"
        Private Shared _rules As List(Of Tuple(Of String, String, Boolean))
        Private Shared ReadOnly _lock As New Object

        Private Sub New()
        End Sub

        ''' <summary>True when the current user may use the part, action or command of the key; True for an empty key.</summary>
        Public Shared Function isPermited(pSecurityKey As String) As Boolean
            If String.IsNullOrWhiteSpace(pSecurityKey) Then Return True
            Dim _key = pSecurityKey.Trim()
            Dim _rules = Rules()
            For Each _user In {velvatixContext.CurrentUserCode, "*"}
                Dim _best As Tuple(Of String, String, Boolean) = Nothing
                For Each _rule In _rules
                    If Not String.Equals(_rule.Item1, _user, StringComparison.OrdinalIgnoreCase) Then Continue For
                    If Not Matches(_rule.Item2, _key) Then Continue For
                    If _best Is Nothing OrElse Precision(_rule.Item2) > Precision(_best.Item2) Then _best = _rule
                Next
                If _best IsNot Nothing Then Return _best.Item3
            Next
            Return True
        End Function

        Private Shared Function Matches(pPattern As String, pKey As String) As Boolean
            If pPattern.EndsWith("*") Then Return pKey.StartsWith(pPattern.TrimEnd("*"c), StringComparison.OrdinalIgnoreCase)
            Return String.Equals(pPattern, pKey, StringComparison.OrdinalIgnoreCase)
        End Function

        ''' <summary>An exact key is more precise than any pattern; a longer pattern more than a shorter one.</summary>
        Private Shared Function Precision(pPattern As String) As Integer
            Return If(pPattern.EndsWith("*"), pPattern.Length, Integer.MaxValue)
        End Function

        Private Shared Function Rules() As List(Of Tuple(Of String, String, Boolean))
            SyncLock _lock
                If _rules Is Nothing Then
                    _rules = New List(Of Tuple(Of String, String, Boolean))
                    Dim _table = DataStore.Load(TableName)
                    If _table.Columns.Contains("UserCode") AndAlso _table.Columns.Contains("SecurityKey") AndAlso _table.Columns.Contains("Granted") Then
                        For Each _row As DataRow In _table.Rows
                            Dim _pattern = If(_row("SecurityKey"), String.Empty).ToString().Trim()
                            If _pattern.Length = 0 Then Continue For
                            _rules.Add(Tuple.Create(If(_row("UserCode"), "*").ToString().Trim(), _pattern,
                                                    If(_row("Granted"), "Y").ToString().Trim().MatchesRegExp("^(Y|1|True|Yes)$", True)))
                        Next
                    End If
                End If
                Return _rules
            End SyncLock
        End Function

        ''' <summary>Forgets the loaded rules, so that they are read again from the data store.</summary>
        Public Shared Sub InvalidateCache()
            SyncLock _lock
                _rules = Nothing
            End SyncLock
        End Sub
    End Class

End Namespace
