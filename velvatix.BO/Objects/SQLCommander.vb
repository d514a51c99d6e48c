' velvatix.BO core: SQLCommander, the SQL lines of a command script run on the data store.
Imports System.Text.RegularExpressions

Namespace BO

    ''' <summary>
    ''' Runs the SQL lines of a command script (UCBase.RunSqlScript) on the data store, which stands in for the database:
    ''' INSERT INTO t (c1, c2) VALUES (v1, v2), UPDATE t SET c1 = v1, ... [WHERE condition] and DELETE FROM t [WHERE condition].
    ''' Values are literals ('text', numbers, NULL); a condition is a DataTable filter expression (c1 = 'x' AND c2 &gt; 3).
    ''' </summary>
    Partial Public Class SQLCommander

        Public Sub New()
        End Sub

        Private Shared ReadOnly _insert As New Regex("^\s*INSERT\s+INTO\s+\[?(?<t>\w+)\]?\s*\((?<c>[^)]*)\)\s*VALUES\s*\((?<v>.*)\)\s*;?\s*$", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
        Private Shared ReadOnly _update As New Regex("^\s*UPDATE\s+\[?(?<t>\w+)\]?\s+SET\s+(?<s>.+?)(\s+WHERE\s+(?<w>.+?))?\s*;?\s*$", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
        Private Shared ReadOnly _delete As New Regex("^\s*DELETE\s+(FROM\s+)?\[?(?<t>\w+)\]?(\s+WHERE\s+(?<w>.+?))?\s*;?\s*$", RegexOptions.IgnoreCase Or RegexOptions.Singleline)

        ''' <summary>Runs one insert, update or delete line on the connection (the data store's, see CONInfo); returns the number
        ''' of records it affected. pTimeout (seconds, 0 none) is kept for a database; the data store answers at once.</summary>
        Public Shared Function RunInsertUpdate(pSql As String, pConnection As String, pTimeout As Integer) As Integer
            If Not CONInfo.IsDataStore(pConnection) Then Throw New InvalidOperationException(String.Format("Connection '{0}' is not reachable: only the data store is", pConnection))
            Dim m = _insert.Match(pSql)
            If m.Success Then
                Dim t = DataStore.Load(m.Groups("t").Value)
                Dim cols = Items(m.Groups("c").Value).Select(Function(c) c.Trim("[]".ToCharArray())).ToList()
                Dim vals = Items(m.Groups("v").Value)
                If cols.Count <> vals.Count Then Throw New ArgumentException("INSERT has " & cols.Count & " columns and " & vals.Count & " values")
                Dim r = t.NewRow()
                For i = 0 To cols.Count - 1
                    SetValue(t, r, cols(i), vals(i))
                Next
                t.Rows.Add(r)
                DataStore.Save(t)
                Return 1
            End If
            m = _update.Match(pSql)
            If m.Success Then
                Dim t = DataStore.Load(m.Groups("t").Value)
                Dim rows = Where(t, m.Groups("w").Value)
                For Each a In Items(m.Groups("s").Value)
                    Dim eq = a.IndexOf("="c)
                    If eq < 0 Then Throw New ArgumentException("SET needs column = value: " & a)
                    For Each r In rows
                        SetValue(t, r, a.Substring(0, eq).Trim("[] ".ToCharArray()), a.Substring(eq + 1))
                    Next
                Next
                If rows.Length > 0 Then DataStore.Save(t)
                Return rows.Length
            End If
            m = _delete.Match(pSql)
            If m.Success Then
                Dim t = DataStore.Load(m.Groups("t").Value)
                Dim rows = Where(t, m.Groups("w").Value)
                For Each r In rows
                    t.Rows.Remove(r)
                Next
                If rows.Length > 0 Then DataStore.Save(t)
                Return rows.Length
            End If
            Throw New NotSupportedException("Only INSERT, UPDATE and DELETE lines run on the data store: " & pSql)
        End Function

        Private Shared Function Items(pList As String) As List(Of String)
            ' Items joined by commas; a quoted text keeps its commas.
            Dim res As New List(Of String)
            Dim cur As New Text.StringBuilder
            Dim quoted = False
            For Each ch In pList
                If ch = "'"c Then quoted = Not quoted
                If ch = ","c AndAlso Not quoted Then
                    res.Add(cur.ToString().Trim())
                    cur.Clear()
                Else
                    cur.Append(ch)
                End If
            Next
            If cur.ToString().Trim() <> String.Empty OrElse res.Count > 0 Then res.Add(cur.ToString().Trim())
            Return res
        End Function

        Private Shared Function Where(pTable As DataTable, pCondition As String) As DataRow()
            If String.IsNullOrWhiteSpace(pCondition) Then Return pTable.Rows.Cast(Of DataRow)().ToArray()
            Return pTable.Select(pCondition)
        End Function

        Private Shared Sub SetValue(pTable As DataTable, pRow As DataRow, pColumn As String, pLiteral As String)
            If Not pTable.Columns.Contains(pColumn) Then pTable.Columns.Add(pColumn)
            Dim v = pLiteral.Trim()
            If v.Equals("NULL", StringComparison.OrdinalIgnoreCase) Then
                pRow(pColumn) = DBNull.Value
            ElseIf v.StartsWith("'") AndAlso v.EndsWith("'") AndAlso v.Length >= 2 Then
                pRow(pColumn) = v.Substring(1, v.Length - 2).Replace("''", "'")
            Else
                pRow(pColumn) = Convert.ChangeType(v, pTable.Columns(pColumn).DataType, Globalization.CultureInfo.InvariantCulture)
            End If
        End Sub
    End Class

End Namespace
