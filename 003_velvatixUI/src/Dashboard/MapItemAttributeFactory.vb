' Builds XtraMap attributes for map shapes from a DataTable. The first column holds the shape id
' and each remaining column becomes one attribute. An id-to-row dictionary is built lazily on
' first lookup and reused for every later shape. Attribute values come out as doubles for Decimal
' or Double columns and as text for all others.
Imports velvatix.Helper
Namespace Dashboard
Friend Class MapItemAttributeFactory


    ''' <summary>
    ''' The empty table created here is replaced by the constructor's argument, which may be
    ''' Nothing.
    ''' </summary>
    Private _dataTable As New Data.DataTable
    Private _cachedDictionary As Dictionary(Of String, DataRow)
    Private Function Count() As Integer
        Return _dataTable.Columns.Count
    End Function

    Public Sub New(pDataTable As DataTable)
        _dataTable = pDataTable
    End Sub

    ''' <summary>
    ''' Built only once. A Nothing table or one with fewer than two columns gives an empty
    ''' dictionary, so no shape gets attributes. With duplicate ids such as "A", "A", the first row
    ''' wins.
    ''' </summary>
    Private Function GetDictionary() As Dictionary(Of String, DataRow)
        If _cachedDictionary Is Nothing Then
            _cachedDictionary = New Dictionary(Of String, DataRow)
            If Not _dataTable Is Nothing Then
                If (_dataTable.Columns.Count >= 2) Then
                    For Each row As DataRow In _dataTable.Rows
                        ' DBNull converts to an empty string, so all rows with a null id share the
                        ' key "".
                        Dim pId As String = row(0).ToString()
                        If Not _cachedDictionary.ContainsKey(pId) Then _cachedDictionary.Add(pId, row)
                    Next
                End If

            End If
        End If

        Return _cachedDictionary
    End Function

    Public Function BuildMapItemAttributes(pShapeId As String) As List(Of DevExpress.XtraMap.MapItemAttribute)
        Dim _retList = New List(Of DevExpress.XtraMap.MapItemAttribute)
        If GetDictionary().ContainsKey(pShapeId) Then
            Dim _dataRow As DataRow = GetDictionary()(pShapeId)
            For Each _col As DataColumn In _dataTable.Columns
                If _col.Ordinal = 0 Then Continue For
                Dim _att As New DevExpress.XtraMap.MapItemAttribute
                _att.Name = _col.ColumnName.Trim()
                _att.Type = _col.DataType
                ' Matches type names such as "System.Decimal" or "System.Double". Columns of Int32
                ' or Single fall to the string branch even though Type still reports the column's
                ' own type.
                If _col.DataType.ToString().MatchesRegExp("Decimal|Double", True) Then
                    _att.Value = _dataRow(_col).ToString().ToDouble()
                Else
                    _att.Value = _dataRow(_col).ToString()
                End If

                _retList.Add(_att)
            Next
        End If

        Return _retList
    End Function
End Class
End Namespace
