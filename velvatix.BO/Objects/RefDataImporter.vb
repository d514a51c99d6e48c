' velvatix.BO core: RefDataImporter as its callers in velvatix.UI use it.
Imports System.ComponentModel

Namespace BO

    ''' <summary>
    ''' Brings reference data into the data store: rows of a business-object type (velvatix.BO.HR.EMPInfo goes to table
    ''' "EMP": the class name without "Info") or of a user table (the table of that name). A row whose key is stored
    ''' already is updated when _update, a new one is inserted when _insert; the rows refused stay for the user.
    ''' </summary>
    Partial Public Class RefDataImporter
        Private Shared ReadOnly _cache As New Dictionary(Of String, DataTable)(StringComparer.OrdinalIgnoreCase)
        Private ReadOnly _dataName As String = String.Empty

        Public Property _insert As Boolean = True
        Public Property _update As Boolean = True
        ''' <summary>Why each refused row of the last TransferIn was refused.</summary>
        Public ReadOnly Property Errors As New List(Of String)

        Public Sub New()
        End Sub

        Public Sub New(pDataName As String)
            _dataName = pDataName
        End Sub

        ''' <summary>The data-store table of a type or user table name.</summary>
        Public Shared Function TableName(pDataName As String) As String
            Dim t = BOFactory.FindType(pDataName)
            If t Is Nothing Then Return pDataName
            Return If(t.Name.EndsWith("Info") AndAlso t.Name.Length > 4, t.Name.Substring(0, t.Name.Length - 4), t.Name)
        End Function

        Private Shared Function StoredTable(pDataName As String) As DataTable
            Dim _t As DataTable = Nothing
            If Not _cache.TryGetValue(pDataName, _t) Then
                _t = DataStore.Load(TableName(pDataName))
                ' a table the program ships with (its seed) that nobody has read yet starts from the seed, as RecordList does
                Dim _seed = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Seed", _t.TableName & ".xml")
                If _t.Columns.Count = 0 AndAlso IO.File.Exists(_seed) Then
                    Dim _ds As New DataSet
                    _ds.ReadXml(_seed)
                    If _ds.Tables.Contains(_t.TableName) Then _t = _ds.Tables(_t.TableName).Copy()
                End If
                _cache(pDataName) = _t
            End If
            Return _t
        End Function

        ''' <summary>Forgets the stored table read for that name, so the next import reads it again.</summary>
        Public Shared Sub InvalidateCache(pDataName As String)
            _cache.Remove(pDataName)
        End Sub

        ''' <summary>One object of the type per row, its properties filled from the columns of the same name (a user table gives its rows).</summary>
        Public Function ReadDataTable(pTable As DataTable) As List(Of Object)
            Dim _lst As New List(Of Object)
            If pTable Is Nothing Then Return _lst
            If BOFactory.FindType(_dataName) Is Nothing Then Return pTable.DefaultView.Cast(Of Object)().ToList()
            For Each _row As DataRow In pTable.Rows
                Dim _obj = BOFactory.NewBO(_dataName, Nothing)
                ' a stored row is updated: the object starts from it, so the columns the source lacks keep their values
                Dim _stored = Find(StoredTable(_dataName), BOFactory.GetKeys(_dataName), BOFactory.Obj2Dictionary_Obj(_row))
                If _stored IsNot Nothing Then BOFactory.ApplyPreset(_obj, BOFactory.Obj2Dictionary(_stored))
                BOFactory.ApplyPreset(_obj, BOFactory.Obj2Dictionary(_row).Where(Function(kv) kv.Value <> "").ToDictionary(Function(kv) kv.Key, Function(kv) kv.Value))
                _lst.Add(_obj)
            Next
            Return _lst
        End Function

        ''' <summary>Writes the objects to the store; the written ones leave the list, the refused stay. Returns how many were written.</summary>
        Public Function TransferIn(pList As IList) As Integer
            Dim _done = Write(pList.Cast(Of Object)().ToList(), BOFactory.GetKeys(_dataName))
            For Each _o In _done
                pList.Remove(_o)
            Next
            Return _done.Count
        End Function

        ''' <summary>Writes the rows (objects or data rows) by key; returns those written.</summary>
        Private Function Write(pItems As List(Of Object), pKeys As List(Of String)) As List(Of Object)
            Errors.Clear()
            Dim _table = StoredTable(_dataName).Copy()
            Dim _done As New List(Of Object)
            For Each _item In pItems
                Dim _values = BOFactory.Obj2Dictionary_Obj(_item)
                ' an object's read-only properties (Code, Description, ...) are no columns of its table
                If Not TypeOf _item Is DataRow Then _values = _values.Where(Function(kv) Not TypeDescriptor.GetProperties(_item)(kv.Key).IsReadOnly).ToDictionary(Function(kv) kv.Key, Function(kv) kv.Value, StringComparer.OrdinalIgnoreCase)
                If pKeys.Any(Function(k) Not _values.ContainsKey(k) OrElse String.IsNullOrEmpty(Convert.ToString(_values(k)))) Then
                    Errors.Add(String.Format("{0} is empty", String.Join(",", pKeys))) : Continue For
                End If
                Dim _found = Find(_table, pKeys, _values)
                If _found Is Nothing AndAlso Not _insert Then Errors.Add(String.Format("{0} is not stored yet", Key(_values, pKeys))) : Continue For
                If _found IsNot Nothing AndAlso Not _update Then Errors.Add(String.Format("{0} is stored already", Key(_values, pKeys))) : Continue For
                Dim _row = If(_found, _table.NewRow())
                For Each kv In _values
                    If Not _table.Columns.Contains(kv.Key) Then _table.Columns.Add(kv.Key, GetType(String))
                    Dim _col = _table.Columns(kv.Key)
                    _row(_col) = If(kv.Value Is Nothing OrElse kv.Value Is DBNull.Value, DBNull.Value, If(_col.DataType Is GetType(String), Convert.ToString(kv.Value), kv.Value))
                Next
                If _found Is Nothing Then _table.Rows.Add(_row)
                _done.Add(_item)
            Next
            _table.TableName = TableName(_dataName)
            DataStore.Save(_table)
            InvalidateCache(_dataName)
            Return _done
        End Function

        ''' <summary>The row of the table with the key values given, or Nothing (always without keys).</summary>
        Private Shared Function Find(pTable As DataTable, pKeys As List(Of String), pValues As Dictionary(Of String, Object)) As DataRow
            If pKeys.Count = 0 Then Return Nothing
            Return pTable.Rows.Cast(Of DataRow)().FirstOrDefault(Function(r) pKeys.All(Function(k) pTable.Columns.Contains(k) AndAlso pValues.ContainsKey(k) AndAlso String.Equals(Convert.ToString(r(k)), Convert.ToString(pValues(k)), StringComparison.OrdinalIgnoreCase)))
        End Function

        Private Shared Function Key(pValues As Dictionary(Of String, Object), pKeys As List(Of String)) As String
            Return String.Join(",", pKeys.Select(Function(k) Convert.ToString(pValues(k))))
        End Function

        ''' <summary>
        ''' Imports a table of rows for a type or user table (the URL commands import/transferin and TransferIn's user
        ''' tables): dictionary "mode" (i insert, u update; default iu) and "key" (the key column of a user table).
        ''' Returns how many rows were written.
        ''' </summary>
        Public Shared Function Import(pDataName As String, pTable As DataTable, pDic As Dictionary(Of String, String)) As Integer
            If pTable Is Nothing Then Return 0
            Dim _mode As String = "iu", _key As String = String.Empty
            If pDic IsNot Nothing Then
                If pDic.ContainsKey("mode") Then _mode = pDic("mode")
                If pDic.ContainsKey("key") Then _key = pDic("key")
            End If
            Dim _imp As New RefDataImporter(pDataName) With {._insert = _mode.ToLower().Contains("i"), ._update = _mode.ToLower().Contains("u")}
            If BOFactory.FindType(pDataName) IsNot Nothing Then Return _imp.TransferIn(_imp.ReadDataTable(pTable))
            Dim _keys = If(String.IsNullOrEmpty(_key), New List(Of String), _key.Split(","c).ToList())
            Return _imp.Write(pTable.Rows.Cast(Of Object)().ToList(), _keys).Count
        End Function
    End Class

End Namespace
