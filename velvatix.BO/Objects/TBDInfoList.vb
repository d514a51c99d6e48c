' velvatix.BO core: TBDInfoList, the user tables' definitions, as the transfer-in part (TIUC) titles a user table by them.

Namespace BO

    ''' <summary>The user tables' definitions: data-store table "TBD" (Code, Descriptn).</summary>
    Partial Public Class TBDInfoList
        Inherits List(Of Object)

        Public Sub New()
        End Sub

        ''' <summary>The description of a user table; its code when the table is not described.</summary>
        Public Shared Function GetDescription(pCode As String) As String
            Dim _t = DataStore.Load("TBD")
            If _t.Columns.Contains("Code") AndAlso _t.Columns.Contains("Descriptn") Then
                Dim _row = _t.Rows.Cast(Of DataRow)().FirstOrDefault(Function(r) String.Equals(Convert.ToString(r("Code")), pCode, StringComparison.OrdinalIgnoreCase))
                If _row IsNot Nothing AndAlso Not String.IsNullOrEmpty(Convert.ToString(_row("Descriptn"))) Then Return Convert.ToString(_row("Descriptn"))
            End If
            Return pCode
        End Function
    End Class

End Namespace
