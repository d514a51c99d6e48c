' velvatix.BO core: PFAInfoList, the actions of a template form as the form part (FORMUC) lists them.

Namespace BO

    Partial Public Class PFAInfoList

        ''' <summary>The actions of a form from table "PFA" (PbfCode, ActionCode, Descriptn, MyCommand, MyArgs, Confirmation).</summary>
        Public Shared Function GetPFAInfoList(pPbfCode As String) As List(Of PFAInfo)
            Dim _t = DataStore.Load("PFA")
            Dim _s = Function(r As DataRow, n As String) If(_t.Columns.Contains(n), Convert.ToString(r(n)), String.Empty)
            Return _t.Rows.Cast(Of DataRow)().Where(Function(r) String.Equals(_s(r, "PbfCode"), pPbfCode, StringComparison.OrdinalIgnoreCase)).
                Select(Function(r) New PFAInfo With {.PbfCode = _s(r, "PbfCode"), .ActionCode = _s(r, "ActionCode"), .Descriptn = _s(r, "Descriptn"),
                    .MyCommand = _s(r, "MyCommand"), .MyArgs = _s(r, "MyArgs"), .Confirmation = _s(r, "Confirmation")}).ToList()
        End Function
    End Class

End Namespace
