Imports System.ComponentModel

Namespace BO

    Partial Public NotInheritable Class List2Table
        ''' <summary>A table named pName from a list of objects of any kind: a column per property of the first item
        ''' (or the columns of DataRowView/DataRow items), a row per item.</summary>
        Public Shared Function CreateTable(pList As IEnumerable, pName As String) As DataTable
            ' An empty or missing name gives a table named "Table"; a Nothing list returns it with
            ' no columns or rows.
            Dim _table As New DataTable(If(String.IsNullOrEmpty(pName), "Table", pName))
            If pList Is Nothing Then Return _table
            Dim _props As PropertyDescriptorCollection = Nothing
            For Each _item In pList
                ' A DataRowView is unwrapped to its row, so both kinds take the DataRow branch.
                If TypeOf _item Is DataRowView Then _item = CType(_item, DataRowView).Row
                If TypeOf _item Is DataRow Then
                    Dim _row = CType(_item, DataRow)
                    ' Columns come only from the first row's table; each later row's ItemArray is
                    ' added by position against them.
                    If _table.Columns.Count = 0 Then
                        For Each _c As DataColumn In _row.Table.Columns
                            _table.Columns.Add(_c.ColumnName, _c.DataType)
                        Next
                    End If
                    _table.Rows.Add(_row.ItemArray)
                    Continue For
                End If
                ' Properties are read once, from the first item that is not a row, and are then
                ' used for every later item.
                If _props Is Nothing Then
                    _props = TypeDescriptor.GetProperties(_item)
                    For Each _p As PropertyDescriptor In _props
                        Dim _t = If(Nullable.GetUnderlyingType(_p.PropertyType), _p.PropertyType)
                        ' For example, Integer? becomes an Integer column and a List becomes an
                        ' Object column.
                        _table.Columns.Add(_p.Name, If(_t.IsPrimitive OrElse _t Is GetType(String) OrElse _t Is GetType(Date) OrElse _t Is GetType(Decimal), _t, GetType(Object)))
                    Next
                End If
                Dim _values(_props.Count - 1) As Object
                For _i = 0 To _props.Count - 1
                    ' A property that returns Nothing is stored as DBNull.
                    _values(_i) = If(_props(_i).GetValue(_item), DBNull.Value)
                Next
                _table.Rows.Add(_values)
            Next
            Return _table
        End Function
    End Class

End Namespace
