' velvatix.BO SQLBuilder: QD, a query definition over the data store; members that no job reaches yet say what they are for.

Imports System.Text.RegularExpressions

Namespace BO.SQLBuilder

    ''' <summary>
    ''' A query definition kept in the data-store table "QD" (QdId, Descriptn, DAG, Source, Columns, Filters): the rows of
    ''' the data-store table Source, only the Columns listed (all when empty), that match every filter. Filters are
    ''' "Column=value" texts separated by ";"; a value may hold [P1]-style variables (DecorateFilters fills them), a value
    ''' with "|" is a list (L1) and a filter whose value stays empty is left out.
    ''' </summary>
    Partial Public Class QD

        Public Sub New()
        End Sub

        Public Property QdId As String = String.Empty
        Public Property Description As String = String.Empty
        Public Property DAG As String = String.Empty
        Public Property Source As String = String.Empty
        Public Property Columns As String = String.Empty
        Public Property Filters As New List(Of Object)

        Public Function AddFilter(ParamArray args As Object()) As Object
            Throw New NotImplementedException("QD.AddFilter: add filter")
        End Function

        Public Function Clone() As QD
            Return New QD With {.QdId = QdId, .Description = Description, .DAG = DAG, .Source = Source, .Columns = Columns, .Filters = New List(Of Object)(Filters)}
        End Function

        ''' <summary>Fills the [Variable] placeholders of the filters from the dictionary (missing ones become empty).</summary>
        Public Sub DecorateFilters(pVariables As IDictionary(Of String, String))
            Filters = Filters.Select(Function(f) CObj(Convert.ToString(f).DecorateWithDictionary(pVariables, True, ""))).ToList()
        End Sub

        Public Shared Function Exists(pQdId As String) As Boolean
            Return QDInfoList.ContainsCode(pQdId, Nothing)
        End Function

        ''' <summary>The rows of the source table matching the filters, with the listed columns.</summary>
        Public Function Extract(pWhere As String, pOrderBy As String) As DataTable
            Dim src = DataStore.Load(Source)
            Dim res = src.Clone()
            res.TableName = QdId
            Dim conds = Filters.Select(Function(f) Regex.Match(Convert.ToString(f), "^\s*(\w+)\s*=(.*)$")).Where(Function(m) m.Success AndAlso m.Groups(2).Value.Trim() <> "" AndAlso src.Columns.Contains(m.Groups(1).Value)).
                Select(Function(m) New With {.Col = m.Groups(1).Value, .Vals = m.Groups(2).Value.Split("|"c).Select(Function(v) v.Trim()).ToList()}).ToList()
            For Each r As DataRow In src.Rows
                If conds.All(Function(c) c.Vals.Any(Function(v) String.Equals(v, Convert.ToString(r(c.Col)), StringComparison.OrdinalIgnoreCase))) Then res.ImportRow(r)
            Next
            If Not String.IsNullOrWhiteSpace(Columns) Then
                Dim keep = Columns.Split(","c).Select(Function(c) c.Trim()).ToList()
                For Each c In res.Columns.Cast(Of DataColumn)().Where(Function(x) Not keep.Contains(x.ColumnName)).ToList()
                    res.Columns.Remove(c)
                Next
            End If
            Return res
        End Function

        ''' <summary>The query definition of the data store; Nothing when there is none.</summary>
        Public Shared Function GetQD(pQdId As String) As QD
            Dim r = QDInfoList.Table().Rows.Cast(Of DataRow)().FirstOrDefault(Function(x) String.Equals(Convert.ToString(x("QdId")), pQdId, StringComparison.OrdinalIgnoreCase))
            If r Is Nothing Then Return Nothing
            Return New QD With {.QdId = CStr(r("QdId")), .Description = Convert.ToString(r("Descriptn")), .DAG = Convert.ToString(r("DAG")), .Source = Convert.ToString(r("Source")),
                .Columns = Convert.ToString(r("Columns")), .Filters = Convert.ToString(r("Filters")).Split({";"c}, StringSplitOptions.RemoveEmptyEntries).Cast(Of Object)().ToList()}
        End Function

        Public Function RemoveNoncriticalFilters(ParamArray args As Object()) As Object
            Throw New NotImplementedException("QD.RemoveNoncriticalFilters: remove noncritical filters")
        End Function

        Public Function ToXElement(ParamArray args As Object()) As Object
            Throw New NotImplementedException("QD.ToXElement: to xelement")
        End Function
    End Class

End Namespace
