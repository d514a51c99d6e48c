Imports System.Reflection

Namespace BO

    Public NotInheritable Class List2Table
        Private Sub New()
        End Sub

        ''' <summary>A table with a column per public readable property of T and a row per item of the list.</summary>
        Public Shared Function CreateTableFromList(Of T)(pList As IEnumerable(Of T)) As DataTable
            Dim _table As New DataTable(GetType(T).Name)
            Dim _props = GetType(T).GetProperties(BindingFlags.Public Or BindingFlags.Instance).
                Where(Function(p) p.CanRead AndAlso p.GetIndexParameters().Length = 0).ToList()
            For Each _prop In _props
                _table.Columns.Add(_prop.Name, If(Nullable.GetUnderlyingType(_prop.PropertyType), _prop.PropertyType))
            Next
            For Each _item In pList
                _table.Rows.Add(_props.Select(Function(p) If(p.GetValue(_item), DBNull.Value)).ToArray())
            Next
            Return _table
        End Function
    End Class

End Namespace
