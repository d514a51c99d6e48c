' velvatix.BO core: UpdateCmd, values set on objects, and the "insertupdate" URL command on a data-store table.
Imports System.IO
Imports System.Reflection

Namespace BO

    ''' <summary>
    ''' Sets values on business objects or table rows (UpdateObj, Update), and writes records into a data-store table
    ''' (InsertUpdate). A table command names its table by the "table" argument or its first argument (a table name or a
    ''' class schema name such as velvatix.BO.PS.VOCA, whose last part is the table), its key columns by "key" (comma
    ''' separated; else the class's keys, else the table's first column); its records are the rows of the attached table,
    ''' each with the other arguments as further values, or else the other arguments themselves.
    ''' </summary>
    Partial Public Class UpdateCmd

        Public Sub New()
        End Sub

        ''' <summary>Sets the property (or column) pName of the object (or row) to the text pValue, converted to its type;
        ''' throws when it has no such property.</summary>
        Public Shared Sub UpdateObj(pObj As Object, pName As String, pValue As String)
            If pObj Is Nothing Then Throw New ArgumentNullException("pObj")
            If TypeOf pObj Is DataRowView Then pObj = CType(pObj, DataRowView).Row
            If TypeOf pObj Is DataRow Then
                Dim r = CType(pObj, DataRow)
                If Not r.Table.Columns.Contains(pName) Then Throw New MissingMemberException(r.Table.TableName, pName)
                r(pName) = ConvertTo(pValue, r.Table.Columns(pName).DataType)
                Return
            End If
            Dim p = pObj.GetType().GetProperty(pName, BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.IgnoreCase)
            If p Is Nothing OrElse Not p.CanWrite Then Throw New MissingMemberException(pObj.GetType().Name, pName)
            p.SetValue(pObj, ConvertTo(pValue, p.PropertyType), Nothing)
        End Sub

        ''' <summary>Sets pName to pValue on each object of the list (the rows a command amends) and stores the business
        ''' objects in their table, matched by their key (one not stored yet is not added); returns how many.</summary>
        Public Shared Function Update(pData As IEnumerable, pName As String, pValue As String) As Integer
            Dim objs = pData.Cast(Of Object)().ToList()
            For Each o In objs
                UpdateObj(o, pName, pValue)
            Next
            For Each g In objs.Where(Function(o) Not TypeOf o Is DataRow AndAlso Not TypeOf o Is DataRowView).GroupBy(Function(o) o.GetType().FullName)
                RefDataImporter.InvalidateCache(g.Key)
                Dim imp As New RefDataImporter(g.Key) With {._insert = False}
                imp.TransferIn(g.ToList())
            Next
            Return objs.Count
        End Function

        Private Shared Function ConvertTo(pValue As String, pType As Type) As Object
            Dim t = If(Nullable.GetUnderlyingType(pType), pType)
            If String.IsNullOrEmpty(pValue) AndAlso (t IsNot pType OrElse t Is GetType(Date)) Then Return Nothing
            If t Is GetType(Object) OrElse t Is GetType(String) Then Return pValue
            If t Is GetType(Boolean) Then Return pValue.Trim().ToUpper() Like "[Y1T]*"
            Return Convert.ChangeType(pValue, t, Globalization.CultureInfo.InvariantCulture)
        End Function

        ''' <summary>
        ''' The "insertupdate" URL command: each record updates the stored row of the same key values, or is added as a new
        ''' row. Returns False when it could not (no table, a record without key value, a store error); the reason is then
        ''' the command's output (GetOutputVariable), else the output tells how many records were inserted and updated.
        ''' </summary>
        Public Shared Function InsertUpdate(pArgs As velvatixCmdArgs) As Boolean
            Try
                Dim target = TableCommand.FromArgs(pArgs)
                Dim t = target.Load()
                Dim ins = 0, upd = 0
                For Each rec In target.Records
                    For Each k In target.Keys
                        If String.IsNullOrEmpty(rec.GetValueByKey(k, "")) Then Throw New ArgumentException(String.Format("Key {0} of {1} has no value", k, target.Table))
                    Next
                    For Each kv In rec
                        If Not t.Columns.Contains(kv.Key) Then t.Columns.Add(kv.Key)
                    Next
                    Dim row = target.Find(t, rec).FirstOrDefault()
                    If row Is Nothing Then
                        row = t.NewRow()
                        t.Rows.Add(row)
                        ins += 1
                    Else
                        upd += 1
                    End If
                    For Each kv In rec
                        row(kv.Key) = If(String.IsNullOrEmpty(kv.Value) AndAlso t.Columns(kv.Key).DataType IsNot GetType(String), CObj(DBNull.Value), ConvertTo(kv.Value, t.Columns(kv.Key).DataType))
                    Next
                Next
                DataStore.Save(t)
                pArgs._output = String.Format("{0}: {1} inserted, {2} updated", target.Table, ins, upd)
                Return True
            Catch ex As Exception
                pArgs._output = ex.Message
                Return False
            End Try
        End Function
    End Class

    ''' <summary>The table, key columns and records of an insertupdate or delete command (see UpdateCmd).</summary>
    Friend Class TableCommand
        Public Table As String
        Public ClassName As String
        Public Keys As List(Of String)
        Public Records As New List(Of Dictionary(Of String, String))

        Private Shared ReadOnly _controlKeys As String() = {"table", "key", "action", "window", "dialog", "be", "entity", "refresh", "show", "confirmation", "confirm", "pfconfirmation", "ack", "acknowledgement"}

        Public Shared Function FromArgs(pArgs As velvatixCmdArgs) As TableCommand
            Dim dic = pArgs.GetNonEmptyDictionary()
            Dim c As New TableCommand
            Dim name As String = Nothing
            If Not dic.TryGetValue("table", name) Then
                name = pArgs.GetDefaultParameter()
                Dim first = dic.FirstOrDefault(Function(kv) kv.Value = name AndAlso Not _controlKeys.Contains(kv.Key, StringComparer.OrdinalIgnoreCase))
                If first.Key IsNot Nothing Then dic.Remove(first.Key)
            End If
            If String.IsNullOrWhiteSpace(name) Then Throw New ArgumentException("The command names no table")
            c.ClassName = name.Trim()
            c.Table = c.ClassName.Split("."c).Last()
            Dim fields = dic.Where(Function(kv) Not _controlKeys.Contains(kv.Key, StringComparer.OrdinalIgnoreCase)).ToDictionary(Function(kv) kv.Key, Function(kv) kv.Value, StringComparer.OrdinalIgnoreCase)
            Dim src = TryCast(pArgs.BO, DataTable)
            If src IsNot Nothing AndAlso src.Rows.Count > 0 Then
                For Each r As DataRow In src.Rows
                    Dim rec = New Dictionary(Of String, String)(fields, StringComparer.OrdinalIgnoreCase)
                    For Each col As DataColumn In src.Columns
                        rec(col.ColumnName) = If(r.IsNull(col), String.Empty, Convert.ToString(r(col), Globalization.CultureInfo.InvariantCulture))
                    Next
                    c.Records.Add(rec)
                Next
            ElseIf fields.Count > 0 Then
                c.Records.Add(fields)
            End If
            Dim key As String = Nothing
            If dic.TryGetValue("key", key) Then
                c.Keys = key.Split(","c).Select(Function(k) k.Trim()).Where(Function(k) k <> "").ToList()
            Else
                c.Keys = If(c.ClassName.Contains("."), BOFactory.GetKeys(c.ClassName), New List(Of String))
                If c.Keys.Count = 0 Then
                    Dim t = c.Load()
                    If t.Columns.Count > 0 Then
                        c.Keys.Add(t.Columns(0).ColumnName)
                    ElseIf c.Records.Count > 0 AndAlso c.Records(0).Count > 0 Then
                        c.Keys.Add(c.Records(0).Keys.First())
                    End If
                End If
            End If
            Return c
        End Function

        ''' <summary>The stored table; a table the program ships a seed for starts from its seed.</summary>
        Public Function Load() As DataTable
            Dim seed = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Seed", Table & ".xml")
            If Not File.Exists(Path.Combine(StoreSettings.DataFolder, Table & ".xml")) AndAlso File.Exists(seed) Then
                Dim ds As New DataSet
                ds.ReadXml(seed)
                If ds.Tables.Contains(Table) Then Return ds.Tables(Table).Copy()
            End If
            Return DataStore.Load(Table)
        End Function

        ''' <summary>The stored rows whose key columns hold the record's key values (those it gives).</summary>
        Public Function Find(pTable As DataTable, pRecord As Dictionary(Of String, String)) As List(Of DataRow)
            Dim given = Keys.Where(Function(k) Not String.IsNullOrEmpty(pRecord.GetValueByKey(k, ""))).ToList()
            If given.Count = 0 OrElse given.Any(Function(k) Not pTable.Columns.Contains(k)) Then Return New List(Of DataRow)
            Return pTable.Rows.Cast(Of DataRow)().Where(Function(r) given.All(Function(k) String.Equals(Convert.ToString(r(k), Globalization.CultureInfo.InvariantCulture), pRecord.GetValueByKey(k, ""), StringComparison.OrdinalIgnoreCase))).ToList()
        End Function
    End Class

End Namespace
