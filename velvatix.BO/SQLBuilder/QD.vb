' velvatix.BO SQLBuilder: QD, a query definition over the data store.

Imports System.Text.RegularExpressions

Namespace BO.SQLBuilder

    ''' <summary>
    ''' A query definition kept in the data-store table "QD" (QdId, Descriptn, DAG, Source, Columns, Filters): the rows of
    ''' the data-store table Source, only the Columns listed (all when empty), that match every filter. Filters are
    ''' "Column=value" texts separated by ";"; a value may hold [P1]-style variables (DecorateFilters fills them), a value
    ''' with "|" is a list (L1) and a filter whose value stays empty is left out. A filter written "!Column=value" is
    ''' fixed and one written "&amp;Column=value" is forced (AND): both stay when a user's saved filters replace the others.
    ''' </summary>
    Partial Public Class QD

        Public Sub New()
        End Sub

        Public Property QdId As String = String.Empty
        Public Property Description As String = String.Empty
        Public Property DAG As String = String.Empty
        Public Property Source As String = String.Empty
        Public Property Columns As String = String.Empty
        ''' <summary>The filters (QDFilter).</summary>
        Public Property Filters As New List(Of Object)

        ''' <summary>Adds a filter: a QDFilter, or its text ("Column=value", "!" fixed, "&amp;" forced).</summary>
        Public Sub AddFilter(pFilter As Object)
            Filters.Add(If(TryCast(pFilter, QDFilter), QDFilter.Parse(Convert.ToString(pFilter))))
        End Sub

        Public Function Clone() As QD
            Return New QD With {.QdId = QdId, .Description = Description, .DAG = DAG, .Source = Source, .Columns = Columns, .Filters = New List(Of Object)(Filters)}
        End Function

        ''' <summary>Fills the [Variable] placeholders of the filters from the dictionary (missing ones become empty).</summary>
        Public Sub DecorateFilters(pVariables As IDictionary(Of String, String))
            Filters = Filters.Select(Function(f) CObj(QDFilter.Parse(Convert.ToString(f)).Decorated(pVariables))).ToList()
        End Sub

        Public Shared Function Exists(pQdId As String) As Boolean
            Return QDInfoList.ContainsCode(pQdId, Nothing)
        End Function

        ''' <summary>The rows of the source table matching the filters, with the listed columns (in that order).</summary>
        Public Function Extract(pWhere As String, pOrderBy As String) As DataTable
            Dim src = QDInfoList.Load(Source)
            Dim res = src.Clone()
            res.TableName = QdId
            Dim conds = Filters.Select(Function(f) Regex.Match(QDFilter.Parse(Convert.ToString(f))._expression, "^\s*(\w+)\s*=(.*)$")).Where(Function(m) m.Success AndAlso m.Groups(2).Value.Trim() <> "" AndAlso src.Columns.Contains(m.Groups(1).Value)).
                Select(Function(m) New With {.Col = m.Groups(1).Value, .Vals = m.Groups(2).Value.Split("|"c).Select(Function(v) v.Trim()).ToList()}).ToList()
            For Each r As DataRow In src.Rows
                If conds.All(Function(c) c.Vals.Any(Function(v) String.Equals(v, Convert.ToString(r(c.Col)), StringComparison.OrdinalIgnoreCase))) Then res.ImportRow(r)
            Next
            If Not String.IsNullOrWhiteSpace(Columns) Then
                Dim keep = Columns.Split(","c).Select(Function(c) c.Trim()).ToList()
                For Each c In res.Columns.Cast(Of DataColumn)().Where(Function(x) Not keep.Contains(x.ColumnName)).ToList()
                    res.Columns.Remove(c)
                Next
                ' in the order listed
                For Each c In keep.Where(Function(k) res.Columns.Contains(k)).Select(Function(k, i) New With {.Name = k, .At = i}).ToList()
                    res.Columns(c.Name).SetOrdinal(c.At)
                Next
            End If
            Return res
        End Function

        ''' <summary>The query definition of the data store; Nothing when there is none.</summary>
        Public Shared Function GetQD(pQdId As String) As QD
            Dim r = QDInfoList.Table().Rows.Cast(Of DataRow)().FirstOrDefault(Function(x) String.Equals(Convert.ToString(x("QdId")), pQdId, StringComparison.OrdinalIgnoreCase))
            If r Is Nothing Then Return Nothing
            Return New QD With {.QdId = CStr(r("QdId")), .Description = Convert.ToString(r("Descriptn")), .DAG = Convert.ToString(r("DAG")), .Source = Convert.ToString(r("Source")),
                .Columns = Convert.ToString(r("Columns")), .Filters = Convert.ToString(r("Filters")).Split({";"c}, StringSplitOptions.RemoveEmptyEntries).Select(Function(f) CObj(QDFilter.Parse(f))).ToList()}
        End Function

        ''' <summary>Drops every filter that is neither fixed nor forced, so a user's saved filters can take their place.</summary>
        Public Sub RemoveNoncriticalFilters()
            Filters = Filters.Select(Function(f) QDFilter.Parse(Convert.ToString(f))).Where(Function(f) f._IsFixFilter OrElse f._forcedAND).Cast(Of Object)().ToList()
        End Sub

        ''' <summary>The query as XML (a user's saved query); pName and pDescription replace "QD" and its own description when given.</summary>
        Public Function ToXElement(pName As String, pDescription As String) As XElement
            Return New XElement(If(String.IsNullOrEmpty(pName), "QD", pName), New XAttribute("QdId", QdId),
                New XElement("Description", If(String.IsNullOrEmpty(pDescription), Description, pDescription)), New XElement("DAG", DAG),
                New XElement("Source", Source), New XElement("Columns", Columns),
                Filters.Select(Function(f) New XElement("Filter", Convert.ToString(f))))
        End Function

        ''' <summary>The query ToXElement wrote.</summary>
        Public Shared Function FromXElement(pXml As XElement) As QD
            Return New QD With {.QdId = CStr(pXml.Attribute("QdId")), .Description = CStr(pXml.Element("Description")), .DAG = CStr(pXml.Element("DAG")),
                .Source = CStr(pXml.Element("Source")), .Columns = CStr(pXml.Element("Columns")),
                .Filters = pXml.Elements("Filter").Select(Function(f) CObj(QDFilter.Parse(f.Value))).ToList()}
        End Function
    End Class

    ''' <summary>One filter of a query: "Column=value"; written "!Column=value" it is fixed, "&amp;Column=value" forced (AND).</summary>
    Public Class QDFilter
        Public _expression As String = String.Empty
        Public _IsFixFilter As Boolean
        Public _forcedAND As Boolean

        Public Shared Function Parse(pText As String) As QDFilter
            Dim m = Regex.Match(If(pText, String.Empty), "^\s*([!&]*)(.*)$")
            Return New QDFilter With {._expression = m.Groups(2).Value.Trim(), ._IsFixFilter = m.Groups(1).Value.Contains("!"), ._forcedAND = m.Groups(1).Value.Contains("&")}
        End Function

        ''' <summary>The same filter with its [Variable] placeholders filled (missing ones become empty).</summary>
        Public Function Decorated(pVariables As IDictionary(Of String, String)) As QDFilter
            Return New QDFilter With {._expression = _expression.DecorateWithDictionary(pVariables, True, ""), ._IsFixFilter = _IsFixFilter, ._forcedAND = _forcedAND}
        End Function

        Public Overrides Function ToString() As String
            Return If(_IsFixFilter, "!", "") & If(_forcedAND, "&", "") & _expression
        End Function
    End Class

End Namespace
