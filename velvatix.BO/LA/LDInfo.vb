' velvatix.BO LA: LDInfo, the ledger settings that journal imports follow.

Namespace BO.LA

    ''' <summary>The ledger settings, read from the data-store table SETTING: LD.RoughMode (0: imported journals are posted
    ''' straight to the ledger; else they are posted rough first). Set them with the "setting" URL command.</summary>
    Partial Public Class LDInfo

        Public Sub New()
        End Sub

        Public Property RoughMode As Integer

        Public Shared Function GetLDInfo() As LDInfo
            Dim t = DataStore.Load("SETTING")
            Dim r = If(t.Columns.Contains("Code"), t.Rows.Cast(Of DataRow)().FirstOrDefault(Function(x) String.Equals(Convert.ToString(x("Code")), "LD.RoughMode", StringComparison.OrdinalIgnoreCase)), Nothing)
            Dim mode As Integer = 0
            If r IsNot Nothing Then Integer.TryParse(Convert.ToString(r("Value")), mode)
            Return New LDInfo With {.RoughMode = mode}
        End Function
    End Class

End Namespace
