' velvatix.BO Apps: Setting, the program settings (data-store table SETTING) that a "setting" URL command writes.

Namespace BO.Apps

    ''' <summary>The program settings: data-store table SETTING (Code, Value), read by the spreadsheet functions, the import
    ''' settings (LEX.*), the ledger settings (LD.*) ...</summary>
    Partial Public Class Setting

        Public Sub New()
        End Sub

        ''' <summary>The arguments that steer how a command runs, not settings to save.</summary>
        Private Shared ReadOnly _controlKeys As String() = {"id", "action", "window", "dialog", "be", "entity", "refresh", "show", "confirmation", "confirm", "pfconfirmation", "ack", "acknowledgement"}

        ''' <summary>Saves each argument of the command ("setting?WeekEnd=6&amp;LD.RoughMode=1") as a setting of that code,
        ''' adding or replacing its value; returns how many were saved.</summary>
        Public Shared Function SaveSetting(pArgs As velvatixCmdArgs) As Integer
            Dim t = DataStore.Load("SETTING")
            For Each c In {"Code", "Value"}
                If Not t.Columns.Contains(c) Then t.Columns.Add(c)
            Next
            Dim n = 0
            For Each kv In pArgs.GetDictionary()
                If String.IsNullOrWhiteSpace(kv.Key) OrElse _controlKeys.Contains(kv.Key, StringComparer.OrdinalIgnoreCase) Then Continue For
                Dim r = t.Rows.Cast(Of DataRow)().FirstOrDefault(Function(x) String.Equals(Convert.ToString(x("Code")), kv.Key.Trim(), StringComparison.OrdinalIgnoreCase))
                If r Is Nothing Then
                    r = t.Rows.Add(kv.Key.Trim(), kv.Value)
                Else
                    r("Value") = kv.Value
                End If
                n += 1
            Next
            If n > 0 Then DataStore.Save(t)
            Return n
        End Function
    End Class

End Namespace
