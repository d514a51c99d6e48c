' velvatix.BO LA: J, a ledger journal, as the journal import (JI) and the held-journal commands (prhj, phj) post it.

Namespace BO.LA

    ''' <summary>
    ''' A journal of a ledger: data-store table "J" (JNo, TxnDate, Ledger, Descriptn, Status, HoldNo, Balance) and its lines in
    ''' "JLine" (JNo, AccntCode, Amount, Descriptn). Status: P posted, R posted rough (provisional), H held in batch HoldNo.
    ''' </summary>
    Partial Public Class J

        Public Sub New()
        End Sub

        Public Property JNo As Integer
        Public Property TxnDate As Date?
        Public Property Ledger As String = String.Empty
        Public Property Descriptn As String
        Public Property Status As String = String.Empty
        Public Property HoldNo As Integer
        Public Property Balance As Decimal
        Public ReadOnly Property Lines As New List(Of JLine)

        ''' <summary>Why the journal cannot be posted; empty when it can: a date, lines with accounts, debits equal to credits.</summary>
        Public Function BrokenRules() As List(Of String)
            Dim _errs As New List(Of String)
            If Not TxnDate.HasValue Then _errs.Add("TxnDate is empty")
            If Lines.Count = 0 Then _errs.Add("The journal has no lines")
            If Lines.Any(Function(l) String.IsNullOrEmpty(l.AccntCode)) Then _errs.Add("A line has no account")
            If Lines.Sum(Function(l) l.Amount) <> 0 Then _errs.Add(String.Format("The journal is not balanced ({0})", Lines.Sum(Function(l) l.Amount)))
            Return _errs
        End Function

        ''' <summary>The held journals of a batch, as one journal (their lines together; the first one's date, ledger and text).</summary>
        Public Shared Function GetHoldJ(pHoldNo As Integer) As J
            Dim _head = DataStore.Load("J"), _lines = DataStore.Load("JLine")
            Dim _held = If(_head.Columns.Contains("HoldNo"), _head.Rows.Cast(Of DataRow)().Where(Function(r) Convert.ToString(r("Status")) = "H" AndAlso Convert.ToString(r("HoldNo")) = CStr(pHoldNo)).ToList(), New List(Of DataRow))
            If _held.Count = 0 Then ExceptionThower.BusinessRuleStop("Held journal {0} does not exist", pHoldNo)
            Dim _j As New J With {.HoldNo = pHoldNo, .Status = "H", .Ledger = Convert.ToString(_held(0)("Ledger")), .Descriptn = Convert.ToString(_held(0)("Descriptn"))}
            Dim _d As Date
            If Date.TryParse(Convert.ToString(_held(0)("TxnDate")), Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, _d) Then _j.TxnDate = _d
            Dim _nos = _held.Select(Function(r) Convert.ToString(r("JNo"))).ToList()
            For Each _r In _lines.Rows.Cast(Of DataRow)().Where(Function(r) _nos.Contains(Convert.ToString(r("JNo"))))
                _j.Lines.Add(New JLine With {.AccntCode = Convert.ToString(_r("AccntCode")), .Amount = CDec(Val(Convert.ToString(_r("Amount")))), .Descriptn = Convert.ToString(_r("Descriptn"))})
            Next
            Return _j
        End Function

        ''' <summary>Sets Balance to the sum of the lines (0 when debits equal credits).</summary>
        Public Sub RecalculateBalance()
            Balance = Lines.Sum(Function(l) l.Amount)
        End Sub

        ''' <summary>Posts the journal (a held one leaves its batch); returns its journal number. pAll is kept for the common signature.</summary>
        Public Function Post(pAll As Boolean) As Integer
            Return Store({Me}, "P", 0)
        End Function

        ''' <summary>Posts the journal rough (provisionally); returns its journal number.</summary>
        Public Function PostRough(pAll As Boolean) As Integer
            Return Store({Me}, "R", 0)
        End Function

        ''' <summary>
        ''' Writes journals with a status (held ones with the batch number): each takes the next journal number, and the
        ''' held rows of a held journal's batch are replaced. Refuses a journal with broken rules. Returns the last number.
        ''' </summary>
        Friend Shared Function Store(pJournals As IEnumerable(Of J), pStatus As String, pHoldNo As Integer) As Integer
            For Each _j In pJournals
                Dim _errs = _j.BrokenRules()
                If pStatus <> "H" AndAlso _errs.Count > 0 Then ExceptionThower.BusinessRuleStop("Journal can not be posted: {0}", String.Join("; ", _errs))
            Next
            Dim _head = DataStore.Load("J"), _lines = DataStore.Load("JLine")
            For Each _c In {"JNo", "TxnDate", "Ledger", "Descriptn", "Status", "HoldNo", "Balance"}
                If Not _head.Columns.Contains(_c) Then _head.Columns.Add(_c)
            Next
            For Each _c In {"JNo", "AccntCode", "Amount", "Descriptn"}
                If Not _lines.Columns.Contains(_c) Then _lines.Columns.Add(_c)
            Next
            Dim _last = _head.Rows.Cast(Of DataRow)().Select(Function(r) CInt(Val(Convert.ToString(r("JNo"))))).DefaultIfEmpty(0).Max()
            For Each _j In pJournals
                If _j.Status = "H" Then
                    Dim _old = _head.Rows.Cast(Of DataRow)().Where(Function(r) Convert.ToString(r("Status")) = "H" AndAlso Convert.ToString(r("HoldNo")) = CStr(_j.HoldNo)).ToList()
                    Dim _nos = _old.Select(Function(r) Convert.ToString(r("JNo"))).ToList()
                    For Each _r In _old : _head.Rows.Remove(_r) : Next
                    For Each _r In _lines.Rows.Cast(Of DataRow)().Where(Function(r) _nos.Contains(Convert.ToString(r("JNo")))).ToList() : _lines.Rows.Remove(_r) : Next
                End If
                _last += 1
                _j.JNo = _last : _j.Status = pStatus : _j.HoldNo = pHoldNo
                _j.RecalculateBalance()
                _head.Rows.Add(_j.JNo, If(_j.TxnDate.HasValue, _j.TxnDate.Value.ToString("yyyy-MM-dd"), ""), _j.Ledger, _j.Descriptn, pStatus, If(pHoldNo = 0, "", CStr(pHoldNo)), _j.Balance.ToString(Globalization.CultureInfo.InvariantCulture))
                For Each _l In _j.Lines
                    _lines.Rows.Add(_j.JNo, _l.AccntCode, _l.Amount.ToString(Globalization.CultureInfo.InvariantCulture), _l.Descriptn)
                Next
            Next
            DataStore.Save(_head)
            DataStore.Save(_lines)
            Return _last
        End Function
    End Class

End Namespace
