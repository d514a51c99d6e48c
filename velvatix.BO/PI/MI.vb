' velvatix.BO PI: MI, the stock movements of an import (the mi command of UCBase): read from a table, posted or held in a batch.

Namespace BO.PI

    ''' <summary>The movements read from a table: rows with the same MNo make one movement (no MNo column: one movement).</summary>
    Partial Public Class MI
        Inherits List(Of M)

        Public Sub New()
        End Sub

        ''' <summary>The batch the movements were posted or held in (0 before).</summary>
        Public Property BatchNo As Integer

        ''' <summary>Reads movement lines from a table (columns MNo, TxnDate, TxnType, Descriptn, ItemCode, Qty, Location).</summary>
        Public Shared Function Import(pData As DataTable) As MI
            Dim _mi As New MI
            If pData Is Nothing Then Return _mi
            Dim _val = Function(r As DataRow, c As String) If(pData.Columns.Contains(c), Convert.ToString(r(c)), String.Empty)
            For Each _grp In pData.Rows.Cast(Of DataRow)().Where(Function(r) _val(r, "ItemCode") <> "" OrElse _val(r, "Qty") <> "").GroupBy(Function(r) _val(r, "MNo"))
                Dim _first = _grp.First()
                Dim _m As New M With {.TxnType = _val(_first, "TxnType"), .Descriptn = _val(_first, "Descriptn")}
                Dim _d As Date
                If pData.Columns.Contains("TxnDate") AndAlso TypeOf _first("TxnDate") Is Date Then
                    _m.TxnDate = CDate(_first("TxnDate"))
                ElseIf Date.TryParse(_val(_first, "TxnDate"), _d) Then
                    _m.TxnDate = _d
                End If
                For Each _r In _grp
                    _m.Lines.Add(New MLine With {.ItemCode = _val(_r, "ItemCode"), .Qty = CDec(Val(_val(_r, "Qty"))), .Location = _val(_r, "Location")})
                Next
                _mi.Add(_m)
            Next
            Return _mi
        End Function

        ''' <summary>True when every movement can be posted (see M.BrokenRules).</summary>
        Public ReadOnly Property IsValid As Boolean
            Get
                Return TrueForAll(Function(m) m.BrokenRules().Count = 0)
            End Get
        End Property

        ''' <summary>Posts the movements in a new batch; returns them with BatchNo set. pAll is kept for the common signature.</summary>
        Public Function Post(pAll As Boolean) As MI
            Return Store("P")
        End Function

        ''' <summary>Holds the movements in a new batch (not posted); returns them with BatchNo set.</summary>
        Public Function Hold() As MI
            Return Store("H")
        End Function

        Private Function Store(pStatus As String) As MI
            If pStatus = "P" AndAlso Not IsValid Then ExceptionThower.BusinessRuleStop("Movement can not be posted: {0}", String.Join("; ", Me.SelectMany(Function(m) m.BrokenRules())))
            Dim _head = DataStore.Load("M"), _lines = DataStore.Load("MLine")
            For Each _c In {"MNo", "TxnDate", "TxnType", "Descriptn", "Status", "BatchNo"}
                If Not _head.Columns.Contains(_c) Then _head.Columns.Add(_c)
            Next
            For Each _c In {"MNo", "ItemCode", "Qty", "Location"}
                If Not _lines.Columns.Contains(_c) Then _lines.Columns.Add(_c)
            Next
            Dim _max = Function(c As String) _head.Rows.Cast(Of DataRow)().Select(Function(r) CInt(Val(Convert.ToString(r(c))))).DefaultIfEmpty(0).Max()
            Dim _last = _max("MNo")
            BatchNo = _max("BatchNo") + 1
            For Each _m In Me
                _last += 1
                _m.MNo = _last
                _head.Rows.Add(_m.MNo, If(_m.TxnDate.HasValue, _m.TxnDate.Value.ToString("yyyy-MM-dd"), ""), _m.TxnType, _m.Descriptn, pStatus, BatchNo)
                For Each _l In _m.Lines
                    _lines.Rows.Add(_m.MNo, _l.ItemCode, _l.Qty.ToString(Globalization.CultureInfo.InvariantCulture), _l.Location)
                Next
            Next
            DataStore.Save(_head)
            DataStore.Save(_lines)
            Return Me
        End Function
    End Class

End Namespace
