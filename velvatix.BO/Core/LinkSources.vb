Imports System.Reflection

Namespace BO

    ''' <summary>A value of a lookup list (table "LOOKUP": LookupCategory, Code, Description).</summary>
    <Serializable()>
    Public Class LOOKUPInfo
        Implements IInfo
        Public Property LookupCategory As String = String.Empty
        Public Property Code As String = String.Empty Implements IInfo.Code
        Public Property Description As String = String.Empty Implements IInfo.Description
        Public Overrides Function ToString() As String
            Return String.Format("[{0}] {1}", Code, Description)
        End Function
    End Class

    ''' <summary>
    ''' Where lists of values come from: a source code names an info list class ("XXX" gives velvatix.BO.*.XXXInfoList with a
    ''' Shared GetXXXInfoList) or a category of the lookup table; field keys map to source codes in table "LINKSRC"
    ''' (Key, SourceCode).
    ''' </summary>
    Public NotInheritable Class LinkSources
        Private Sub New()
        End Sub

        ''' <summary>The list of values the source code names; an empty list for an unknown code.</summary>
        Public Shared Function DetectInfoListBySourceCode(pSourceCode As String) As Object
            If String.IsNullOrEmpty(pSourceCode) Then Return Nothing
            Dim leaf = pSourceCode.Substring(pSourceCode.LastIndexOf("."c) + 1)
            For Each asm In AppDomain.CurrentDomain.GetAssemblies().Where(Function(a) a.GetName().Name.StartsWith("velvatix", StringComparison.OrdinalIgnoreCase))
                Dim t As Type = Nothing
                Try
                    t = asm.GetTypes().FirstOrDefault(Function(x) String.Equals(x.Name, leaf & "InfoList", StringComparison.OrdinalIgnoreCase))
                Catch ex As ReflectionTypeLoadException
                End Try
                If t Is Nothing Then Continue For
                Dim getter = t.GetMethods(BindingFlags.Public Or BindingFlags.Static).FirstOrDefault(Function(m) m.Name.StartsWith("Get") AndAlso m.Name.EndsWith("InfoList") AndAlso m.GetParameters().All(Function(p) p.IsOptional))
                If getter IsNot Nothing Then
                    Try
                        Return getter.Invoke(Nothing, getter.GetParameters().Select(Function(p) p.DefaultValue).ToArray())
                    Catch ex As TargetInvocationException When TypeOf ex.InnerException Is NotImplementedException
                    End Try
                End If
            Next
            Return GetLookupList(pSourceCode)
        End Function

        ''' <summary>The values of a lookup category.</summary>
        Public Shared Function GetLookupList(pCategory As String) As List(Of LOOKUPInfo)
            Dim t = DataStore.Load("LOOKUP")
            If Not t.Columns.Contains("LookupCategory") Then Return New List(Of LOOKUPInfo)
            Return t.Rows.Cast(Of DataRow)().Where(Function(r) String.Equals(Convert.ToString(r("LookupCategory")), pCategory, StringComparison.OrdinalIgnoreCase)).
                Select(Function(r) New LOOKUPInfo With {.LookupCategory = pCategory, .Code = Convert.ToString(r("Code")),
                    .Description = If(t.Columns.Contains("Description"), Convert.ToString(r("Description")), "")}).ToList()
        End Function

        ''' <summary>The source code of a field key (table LINKSRC); the key itself when not mapped.</summary>
        Public Shared Function GetSourceCodeByKey(pKey As String) As String
            Dim t = DataStore.Load("LINKSRC")
            If t.Columns.Contains("Key") AndAlso t.Columns.Contains("SourceCode") Then
                For Each r As DataRow In t.Rows
                    If String.Equals(Convert.ToString(r("Key")), pKey, StringComparison.OrdinalIgnoreCase) Then Return Convert.ToString(r("SourceCode"))
                Next
            End If
            Return If(pKey, String.Empty)
        End Function

        ''' <summary>The list of a lookup link ("CODE" or "CODE?field=value&amp;..."): the named list filtered by the arguments.</summary>
        Public Shared Function BuilInfoListFromURL(pLookupCode As String) As Object
            If String.IsNullOrEmpty(pLookupCode) Then Return Nothing
            Dim parts = pLookupCode.Split({"?"c}, 2)
            Dim list = TryCast(DetectInfoListBySourceCode(parts(0)), IEnumerable)
            If parts.Length = 1 OrElse list Is Nothing Then Return list
            Dim filters = parts(1).Split("&"c).Select(Function(p) p.Split({"="c}, 2)).Where(Function(p) p.Length = 2).ToDictionary(Function(p) p(0), Function(p) p(1))
            Return FilterInfoList(list, filters)
        End Function

        ''' <summary>The items whose named properties equal the filter values ("*" and "?" as wildcards); the list itself without filters.</summary>
        Public Shared Function FilterInfoList(pList As IEnumerable, pFilters As Dictionary(Of String, String)) As IEnumerable
            If pList Is Nothing OrElse pFilters Is Nothing OrElse pFilters.Count = 0 Then Return pList
            Dim r As New List(Of Object)
            For Each it In pList
                Dim values = BOFactory.Obj2Dictionary(it)
                Dim ok = True
                For Each f In pFilters
                    Dim v As String = Nothing
                    If Not values.TryGetValue(f.Key, v) Then Continue For
                    If Not (v Like If(f.Value, "")) AndAlso Not String.Equals(v, f.Value, StringComparison.OrdinalIgnoreCase) Then ok = False : Exit For
                Next
                If ok Then r.Add(it)
            Next
            Return r
        End Function
    End Class

End Namespace

Namespace BO.LA
    ''' <summary>An analysis code (table "NC": Category, Code, Description).</summary>
    <Serializable()>
    Public Class NCInfo
        Implements IInfo
        Public Property Category As String = String.Empty
        Public Property Code As String = String.Empty Implements IInfo.Code
        Public Property Description As String = String.Empty Implements IInfo.Description
        Public Overrides Function ToString() As String
            Return String.Format("[{0}] {1}", Code, Description)
        End Function
    End Class
End Namespace
