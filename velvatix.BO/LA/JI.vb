' velvatix.BO LA: JI, the journals of an import (the ji command of UCBase): read from a table, checked, posted or held.

Namespace BO.LA

    ''' <summary>The journals read from a table: rows with the same JNo make one journal (no JNo column: one journal).</summary>
    Partial Public Class JI
        Inherits List(Of J)

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Reads journal lines (columns JNo, TxnDate, Ledger, Descriptn, AccntCode, Amount; or Debit and Credit instead of
        ''' Amount). With pShrinkAccount the lines of one account in a journal become one line.
        ''' </summary>
        Public Shared Function Import(pData As DataTable, pShrinkAccount As Boolean) As JI
            Dim _ji As New JI
            If pData Is Nothing Then Return _ji
            Dim _val = Function(r As DataRow, c As String) If(pData.Columns.Contains(c), Convert.ToString(r(c)), String.Empty)
            Dim _num = Function(r As DataRow, c As String) CDec(Val(_val(r, c)))
            For Each _grp In pData.Rows.Cast(Of DataRow)().Where(Function(r) _val(r, "AccntCode") <> "" OrElse _val(r, "Amount") <> "").GroupBy(Function(r) _val(r, "JNo"))
                Dim _first = _grp.First()
                Dim _j As New J With {.Ledger = _val(_first, "Ledger").Trim().ToUpper(), .Descriptn = _val(_first, "Descriptn")}
                Dim _d As Date
                If TypeOf If(pData.Columns.Contains("TxnDate"), _first("TxnDate"), Nothing) Is Date Then
                    _j.TxnDate = CDate(_first("TxnDate"))
                ElseIf Date.TryParse(_val(_first, "TxnDate"), _d) Then
                    _j.TxnDate = _d
                End If
                For Each _r In _grp
                    Dim _amt = If(pData.Columns.Contains("Amount"), _num(_r, "Amount"), _num(_r, "Debit") - _num(_r, "Credit"))
                    Dim _same = If(pShrinkAccount, _j.Lines.FirstOrDefault(Function(l) l.AccntCode = _val(_r, "AccntCode")), Nothing)
                    If _same IsNot Nothing Then
                        _same.Amount += _amt
                    Else
                        _j.Lines.Add(New JLine With {.AccntCode = _val(_r, "AccntCode"), .Amount = _amt, .Descriptn = _val(_r, "Descriptn")})
                    End If
                Next
                _ji.Add(_j)
            Next
            Return _ji
        End Function

        ''' <summary>The ledger the journals are for (upper case; empty when none is given).</summary>
        Public ReadOnly Property LDG As String
            Get
                Return If(Count = 0, String.Empty, Me(0).Ledger)
            End Get
        End Property

        ''' <summary>True when every journal can be posted (see J.BrokenRules).</summary>
        Public ReadOnly Property IsValid As Boolean
            Get
                Return TrueForAll(Function(j) j.BrokenRules().Count = 0)
            End Get
        End Property

        ''' <summary>Posts the journals; returns how many. The flags are kept for the common signature.</summary>
        Public Function Post(pAll As Boolean, pSilent As Boolean) As Integer
            J.Store(Me, "P", 0)
            Return Count
        End Function

        ''' <summary>Posts the journals rough (provisionally); returns how many.</summary>
        Public Function PostRough(pAll As Boolean, pSilent As Boolean) As Integer
            J.Store(Me, "R", 0)
            Return Count
        End Function

        ''' <summary>Holds the journals in a new batch (posted later by prhj/phj); returns the batch number.</summary>
        Public Function Hold() As Integer
            Dim _head = DataStore.Load("J")
            Dim _batch = 1 + If(_head.Columns.Contains("HoldNo"), _head.Rows.Cast(Of DataRow)().Select(Function(r) CInt(Val(Convert.ToString(r("HoldNo"))))).DefaultIfEmpty(0).Max(), 0)
            J.Store(Me, "H", _batch)
            Return _batch
        End Function
    End Class

End Namespace
