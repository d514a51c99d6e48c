' velvatix.BO PI: M, a stock movement as the movement import (MI) posts or holds it.

Namespace BO.PI

    ''' <summary>A stock movement: data-store table "M" (MNo, TxnDate, TxnType, Descriptn, Status P/H, BatchNo), its lines in
    ''' "MLine" (MNo, ItemCode, Qty, Location).</summary>
    Partial Public Class M

        Public Sub New()
        End Sub

        Public Property MNo As Integer
        Public Property TxnDate As Date?
        Public Property TxnType As String
        Public Property Descriptn As String
        Public ReadOnly Property Lines As New List(Of MLine)

        ''' <summary>Why the movement cannot be posted; empty when it can: a date and lines with an item and a quantity.</summary>
        Public Function BrokenRules() As List(Of String)
            Dim _errs As New List(Of String)
            If Not TxnDate.HasValue Then _errs.Add("TxnDate is empty")
            If Lines.Count = 0 Then _errs.Add("The movement has no lines")
            If Lines.Any(Function(l) String.IsNullOrEmpty(l.ItemCode)) Then _errs.Add("A line has no item")
            If Lines.Any(Function(l) l.Qty = 0) Then _errs.Add("A line has no quantity")
            Return _errs
        End Function
    End Class

End Namespace
