Namespace BO.Mail

    ''' <summary>A mail command: the subject (Descriptn, with {Key} placeholders filled from the command's arguments),
    ''' its template name and its target; kept in the data store table MCD.</summary>
    Public Class MCD
        Friend Const TableName As String = "MCD"

        Public Property McdCode As String
        Public Property Descriptn As String = String.Empty
        Public Property Template As String = String.Empty
        Public Property Target As String = String.Empty

        Private Sub New()
        End Sub

        Public Shared Function NewMCD(pMcdCode As String) As MCD
            Return New MCD With {.McdCode = pMcdCode}
        End Function

        Public Shared Function Exists(pMcdCode As String) As Boolean
            Return FindRow(Load(), pMcdCode) IsNot Nothing
        End Function

        Friend Shared Function Load() As DataTable
            Dim _table = DataStore.Load(TableName)
            If _table.Columns.Count = 0 Then
                For Each _name In {"McdCode", "Descriptn", "Template", "Target"}
                    _table.Columns.Add(_name, GetType(String))
                Next
            End If
            Return _table
        End Function

        Friend Shared Function FindRow(pTable As DataTable, pMcdCode As String) As DataRow
            Return pTable.AsEnumerable().FirstOrDefault(Function(r) String.Equals(r.Field(Of String)("McdCode"), pMcdCode, StringComparison.OrdinalIgnoreCase))
        End Function

        ''' <summary>Adds the command to the store, or replaces the stored one of the same code.</summary>
        Public Sub Save()
            Dim _table = Load()
            Dim _row = If(FindRow(_table, McdCode), _table.Rows.Add())
            _row("McdCode") = McdCode
            _row("Descriptn") = Descriptn
            _row("Template") = Template
            _row("Target") = Target
            DataStore.Save(_table)
        End Sub
    End Class

End Namespace
