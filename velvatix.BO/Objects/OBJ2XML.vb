' velvatix.BO core: OBJ2XML, an object written as XML (for the command log).

Namespace BO

    ''' <summary>Writes data as XML: a table (one element per row, a child per column), a list (one element per item) or an
    ''' object (a child per property).</summary>
    Partial Public Class OBJ2XML

        Public Sub New()
        End Sub

        Public Shared Function DoConvert(pObj As Object) As XElement
            If pObj Is Nothing Then Return New XElement("Nothing")
            If TypeOf pObj Is DataTable Then
                Dim t = CType(pObj, DataTable)
                Return New XElement(XmlName(If(t.TableName, "Table"), "Table"), t.Rows.Cast(Of DataRow)().Select(Function(r) Item("Row", r)))
            End If
            If TypeOf pObj Is IEnumerable AndAlso Not TypeOf pObj Is String Then
                Return New XElement("List", CType(pObj, IEnumerable).Cast(Of Object)().Select(Function(o) Item(o.GetType().Name, o)))
            End If
            Return Item(pObj.GetType().Name, pObj)
        End Function

        Private Shared Function Item(pName As String, pObj As Object) As XElement
            Return New XElement(XmlName(pName, "Item"), BOFactory.Obj2Dictionary(pObj).Select(Function(kv) New XElement(XmlName(kv.Key, "Field"), kv.Value)))
        End Function

        Private Shared Function XmlName(pName As String, pDefault As String) As String
            Try
                Return Xml.XmlConvert.VerifyName(pName)
            Catch ex As Exception
                Return If(String.IsNullOrEmpty(pName), pDefault, Xml.XmlConvert.EncodeLocalName(pName))
            End Try
        End Function
    End Class

End Namespace
