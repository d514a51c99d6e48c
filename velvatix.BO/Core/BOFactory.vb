Imports System.ComponentModel
Imports System.Reflection

Namespace BO

    ''' <summary>
    ''' Business objects by class name: create one (new or for an id), fill it from a dictionary (preset), its key fields
    ''' (properties marked DataObjectField(True) or named "...Code"/"...Id" first) and its values as a dictionary.
    ''' </summary>
    Public NotInheritable Class BOFactory
        Private Sub New()
        End Sub

        ''' <summary>The type of a class schema name ("velvatix.BO.LA.NA"), searched in the loaded assemblies (case ignored).</summary>
        Public Shared Function FindType(pClassName As String) As Type
            If String.IsNullOrEmpty(pClassName) Then Return Nothing
            For Each asm In AppDomain.CurrentDomain.GetAssemblies()
                Dim t = asm.GetType(pClassName, False, True)
                If t IsNot Nothing Then Return t
            Next
            Return Nothing
        End Function

        ''' <summary>A new object of the class; pId, when given, goes into its first key field.</summary>
        Public Shared Function NewBO(pClassName As String, pId As String) As Object
            Dim t = FindType(pClassName)
            If t Is Nothing Then Throw New ArgumentException(String.Format("Unknown business object {0}", pClassName))
            Dim obj = Activator.CreateInstance(t)
            If Not String.IsNullOrEmpty(pId) Then
                Dim k = GetKeys(pClassName).FirstOrDefault()
                If k IsNot Nothing Then SetValue(obj, k, pId)
            End If
            Return obj
        End Function

        ''' <summary>The stored object of that id when its class can fetch one (Shared Get&lt;Class&gt;(id) or GetObject(id)), else a new one.</summary>
        Public Shared Function CreateNewIfNotExists(pClassName As String, pId As String) As Object
            Dim t = FindType(pClassName)
            If t IsNot Nothing AndAlso Not String.IsNullOrEmpty(pId) Then
                Dim getter = t.GetMethods(BindingFlags.Public Or BindingFlags.Static).FirstOrDefault(Function(m) (m.Name = "Get" & t.Name OrElse m.Name = "GetObject") AndAlso m.GetParameters().Length = 1)
                If getter IsNot Nothing Then
                    Dim found = getter.Invoke(Nothing, {pId})
                    If found IsNot Nothing Then Return found
                End If
            End If
            Return NewBO(pClassName, pId)
        End Function

        ''' <summary>An empty object of the class for its shape (columns, keys); Nothing for an unknown class.</summary>
        Public Shared Function CreateSampleObj(pClassName As String) As Object
            Dim t = FindType(pClassName)
            Return If(t Is Nothing, Nothing, Activator.CreateInstance(t))
        End Function

        ''' <summary>Sets the properties named in the dictionary (the rest stay as they are).</summary>
        Public Shared Sub ApplyPreset(pObj As Object, pValues As IDictionary(Of String, String))
            If pObj Is Nothing OrElse pValues Is Nothing Then Return
            For Each kv In pValues
                SetValue(pObj, kv.Key, kv.Value)
            Next
        End Sub

        Private Shared Sub SetValue(pObj As Object, pName As String, pValue As String)
            Dim p = pObj.GetType().GetProperty(pName, BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.IgnoreCase)
            If p Is Nothing OrElse Not p.CanWrite Then Return
            Dim t = If(Nullable.GetUnderlyingType(p.PropertyType), p.PropertyType)
            Try
                p.SetValue(pObj, If(t Is GetType(Object), CObj(pValue), Convert.ChangeType(pValue, t, Globalization.CultureInfo.InvariantCulture)), Nothing)
            Catch ex As FormatException
            End Try
        End Sub

        ''' <summary>The key fields of the class: properties marked as primary key fields, else the first Code/Id-like property.</summary>
        Public Shared Function GetKeys(pClassName As String) As List(Of String)
            Dim t = FindType(pClassName)
            If t Is Nothing Then Return New List(Of String)
            Dim props = t.GetProperties(BindingFlags.Public Or BindingFlags.Instance)
            Dim keys = props.Where(Function(p) p.GetCustomAttributes(GetType(DataObjectFieldAttribute), True).Cast(Of DataObjectFieldAttribute)().Any(Function(a) a.PrimaryKey)).Select(Function(p) p.Name).ToList()
            If keys.Count = 0 Then
                Dim k = props.FirstOrDefault(Function(p) p.Name.EndsWith("Code", StringComparison.OrdinalIgnoreCase) OrElse p.Name.EndsWith("Id", StringComparison.OrdinalIgnoreCase))
                If k IsNot Nothing Then keys.Add(k.Name)
            End If
            Return keys
        End Function

        ''' <summary>The values of a row or object by field name (text); a table row gives its columns.</summary>
        Public Shared Function Obj2Dictionary(pObj As Object) As Dictionary(Of String, String)
            Return Obj2Dictionary_Obj(pObj).ToDictionary(Function(kv) kv.Key, Function(kv) If(kv.Value Is Nothing OrElse kv.Value Is DBNull.Value, String.Empty, Convert.ToString(kv.Value)), StringComparer.OrdinalIgnoreCase)
        End Function

        Public Shared Function Obj2Dictionary_Obj(pObj As Object) As Dictionary(Of String, Object)
            Dim dic As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
            If pObj Is Nothing Then Return dic
            If TypeOf pObj Is DataRowView Then pObj = CType(pObj, DataRowView).Row
            If TypeOf pObj Is DataRow Then
                Dim r = CType(pObj, DataRow)
                For Each c As DataColumn In r.Table.Columns
                    dic(c.ColumnName) = r(c)
                Next
                Return dic
            End If
            If TypeOf pObj Is IDictionary Then
                For Each k In CType(pObj, IDictionary).Keys
                    dic(Convert.ToString(k)) = CType(pObj, IDictionary)(k)
                Next
                Return dic
            End If
            For Each p As PropertyDescriptor In TypeDescriptor.GetProperties(pObj)
                Try
                    dic(p.Name) = p.GetValue(pObj)
                Catch ex As Exception
                End Try
            Next
            Return dic
        End Function
    End Class

End Namespace
