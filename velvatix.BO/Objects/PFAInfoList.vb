' velvatix.BO core: PFAInfoList as its callers in velvatix.UI use it; members that no job reaches yet say what they are for.

Namespace BO

    Partial Public Class PFAInfoList
        Inherits List(Of Object)

        Public Sub New()
        End Sub

        ''' <summary>True when the form (PbfCode) has the action (ActionCode) in the data-store table PFA; pInfo then holds it.</summary>
        Public Shared Function ContainsCode(pPbfCode As String, pActionCode As String, ByRef pInfo As PFAInfo) As Boolean
            pInfo = New StoreRecords(Of PFAInfo)("PFA").FirstOrDefault(Function(a) String.Equals(Convert.ToString(a.PbfCode), pPbfCode, StringComparison.OrdinalIgnoreCase) AndAlso String.Equals(Convert.ToString(a.ActionCode), pActionCode, StringComparison.OrdinalIgnoreCase))
            Return pInfo IsNot Nothing
        End Function
    End Class

End Namespace
