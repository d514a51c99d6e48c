' velvatix.BO: what the imported documents (HR.ADH advances, EAM.WO work orders) share: reading header and detail rows,
' validation marks, numbering and posting into the data store.
Imports System.ComponentModel
Imports System.Reflection

Namespace BO

    ''' <summary>An imported document: its header fields (the properties), its detail lines and its broken rules.</summary>
    Public MustInherit Class ImportDoc
        ''' <summary>The detail rows of the document (column name to value).</summary>
        <Browsable(False)>
        Public ReadOnly Property Lines As New List(Of Dictionary(Of String, Object))

        ''' <summary>Why the document cannot be posted; empty when it can.</summary>
        Public ReadOnly Property BrokenRules As String
            Get
                Return String.Join("; ", Check())
            End Get
        End Property

        Public ReadOnly Property IsValid As Boolean
            Get
                Return Check().Count = 0
            End Get
        End Property

        Protected MustOverride Function Check() As List(Of String)

        Private Shared Function Fields(pType As Type) As PropertyInfo()
            Return pType.GetProperties(BindingFlags.Public Or BindingFlags.Instance).Where(Function(p) p.CanWrite AndAlso p.GetIndexParameters().Length = 0).ToArray()
        End Function

        ''' <summary>The first data group of a workbook's mapping ranges as header rows, the second (when there is one) as detail rows.</summary>
        Protected Shared Function ReadExcel(pFileName As String) As MasterDetailSet
            Dim _rd As New ExcelReader(pFileName)
            Dim _groups = _rd.GetMapDataGroup
            If _groups.Count = 0 Then ExceptionThower.BusinessRuleStop("No mapping ranges in {0}", pFileName)
            Return New MasterDetailSet With {._master = _rd.ReadMappingRanges(CStr(_groups(0).Code)), ._detail = If(_groups.Count > 1, _rd.ReadMappingRanges(CStr(_groups(1).Code)), Nothing)}
        End Function

        ''' <summary>
        ''' One document per header row; detail rows join the document with the same key value. A document stored already
        ''' (in the table named by its type) starts from its stored values, so the row sets only the columns it maps.
        ''' </summary>
        Protected Shared Function Read(Of T As {ImportDoc, New})(pMaster As DataTable, pDetail As DataTable, pKey As String, pList As IList) As IList
            If pMaster Is Nothing Then Return pList
            Dim _stored = DataStore.Load(GetType(T).Name)
            For Each _row As DataRow In pMaster.Rows
                Dim _doc As New T
                Dim _values = BOFactory.Obj2Dictionary(_row).Where(Function(kv) kv.Value <> "").ToDictionary(Function(kv) kv.Key, Function(kv) kv.Value, StringComparer.OrdinalIgnoreCase)
                Dim _old = If(_stored.Columns.Contains(pKey) AndAlso _values.ContainsKey(pKey), _stored.Rows.Cast(Of DataRow)().FirstOrDefault(Function(r) Convert.ToString(r(pKey)) = _values(pKey)), Nothing)
                If _old IsNot Nothing Then BOFactory.ApplyPreset(_doc, BOFactory.Obj2Dictionary(_old))
                BOFactory.ApplyPreset(_doc, _values)
                If pDetail IsNot Nothing Then
                    Dim _key = Convert.ToString(CallByName(_doc, pKey, CallType.Get))
                    For Each _line As DataRow In pDetail.Rows
                        If Not pDetail.Columns.Contains(pKey) OrElse Convert.ToString(_line(pKey)) = _key Then _doc.Lines.Add(BOFactory.Obj2Dictionary_Obj(_line))
                    Next
                End If
                pList.Add(_doc)
            Next
            Return pList
        End Function

        ''' <summary>The stored documents' key values of a table.</summary>
        Protected Shared Function StoredKeys(pTable As String, pKey As String) As List(Of String)
            Dim _t = DataStore.Load(pTable)
            If Not _t.Columns.Contains(pKey) Then Return New List(Of String)
            Return _t.Rows.Cast(Of DataRow)().Select(Function(r) Convert.ToString(r(pKey))).ToList()
        End Function

        ''' <summary>
        ''' Posts the valid documents: a document without number (0) takes the next one after the highest stored that no
        ''' document of the batch gives itself; one with a stored number replaces it (its lines too, when it brings lines).
        ''' Header rows go to pTable, lines to pTable &amp; "Line". Returns the numbers posted.
        ''' </summary>
        Protected Shared Function Post(pDocs As IEnumerable(Of ImportDoc), pTable As String, pKey As String) As List(Of String)
            Dim _head = DataStore.Load(pTable), _lines = DataStore.Load(pTable & "Line")
            Dim _nos As New List(Of String)
            Dim _last = If(_head.Columns.Contains(pKey), _head.Rows.Cast(Of DataRow)().Select(Function(r) CInt(Val(Convert.ToString(r(pKey))))).DefaultIfEmpty(0).Max(), 0)
            Dim _docs = pDocs.Where(Function(d) d.IsValid).ToList()
            Dim _given = _docs.Select(Function(d) CInt(CallByName(d, pKey, CallType.Get))).ToList()
            For Each _doc In _docs
                If CInt(CallByName(_doc, pKey, CallType.Get)) = 0 Then
                    Do : _last += 1 : Loop While _given.Contains(_last)
                    CallByName(_doc, pKey, CallType.Let, _last)
                End If
                Dim _no = Convert.ToString(CallByName(_doc, pKey, CallType.Get))
                For Each _t In If(_doc.Lines.Count = 0, {_head}, {_head, _lines})
                    If _t.Columns.Contains(pKey) Then
                        For Each _r In _t.Rows.Cast(Of DataRow)().Where(Function(r) Convert.ToString(r(pKey)) = _no).ToList()
                            _t.Rows.Remove(_r)
                        Next
                    End If
                Next
                AddRow(_head, Fields(_doc.GetType()).ToDictionary(Function(p) p.Name, Function(p) p.GetValue(_doc, Nothing)))
                For Each _l In _doc.Lines
                    _l(pKey) = _no
                    AddRow(_lines, _l)
                Next
                _nos.Add(_no)
            Next
            DataStore.Save(_head)
            DataStore.Save(_lines)
            Return _nos
        End Function

        Private Shared Sub AddRow(pTable As DataTable, pValues As Dictionary(Of String, Object))
            Dim _row = pTable.NewRow()
            For Each kv In pValues
                If Not pTable.Columns.Contains(kv.Key) Then pTable.Columns.Add(kv.Key, GetType(String))
                If kv.Value IsNot Nothing AndAlso kv.Value IsNot DBNull.Value Then _row(kv.Key) = If(pTable.Columns(kv.Key).DataType Is GetType(String), Convert.ToString(kv.Value, Globalization.CultureInfo.InvariantCulture), kv.Value)
            Next
            pTable.Rows.Add(_row)
        End Sub
    End Class

End Namespace
