' velvatix.BO PS: AuditList, the object types whose changes are audited, as the transfer-in command asks it.

Namespace BO.PS

    ''' <summary>The audited object types: data-store table "AUDIT" (ObjType, Audit Y/N).</summary>
    Partial Public Class AuditList
        Inherits List(Of Object)

        Public Sub New()
        End Sub

        ''' <summary>True when the type (its class schema name) is listed with Audit = Y (a row without Audit column counts as Y).</summary>
        Public Shared Function Audit(pObjType As String) As Boolean
            Dim _t = DataStore.Load("AUDIT")
            If Not _t.Columns.Contains("ObjType") Then Return False
            Return _t.Rows.Cast(Of DataRow)().Any(Function(r) String.Equals(Convert.ToString(r("ObjType")), pObjType, StringComparison.OrdinalIgnoreCase) AndAlso
                                                      (Not _t.Columns.Contains("Audit") OrElse Convert.ToString(r("Audit")).ToUpper().StartsWith("Y")))
        End Function
    End Class

End Namespace
