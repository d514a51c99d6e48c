' velvatix.BO: what the imported orders (PO.POH, PO.PRH, PO.RQH, SO.SOH) share: a numbered, dated document of a party.
Imports System.ComponentModel

Namespace BO

    ''' <summary>An imported order (header table named by the type, its lines in &lt;table&gt;Line), numbered by OrderNo.</summary>
    Public MustInherit Class OrderDoc
        Inherits ImportDoc

        <DataObjectField(True)>
        Public Property OrderNo As Integer
        Public Property OrderDate As Date?
        Public Property Descriptn As String
        Public Property TxnAmount As Decimal

        ''' <summary>The party of the order (supplier, customer, requester) and the name of its field.</summary>
        Protected MustOverride ReadOnly Property PartyField As String

        ''' <summary>An order needs its party and a date; a numbered one must not be posted already.</summary>
        Protected Overrides Function Check() As List(Of String)
            Dim _errs As New List(Of String)
            If String.IsNullOrEmpty(Convert.ToString(CallByName(Me, PartyField, CallType.Get))) Then _errs.Add(String.Format("{0} is empty", PartyField))
            If Not OrderDate.HasValue Then _errs.Add("OrderDate is empty")
            If OrderNo <> 0 AndAlso StoredKeys(Me.GetType().Name, "OrderNo").Contains(CStr(OrderNo)) Then _errs.Add(String.Format("{0} {1} is posted already", Me.GetType().Name, OrderNo))
            Return _errs
        End Function

        Protected Shared Function ReadOrders(Of T As {OrderDoc, New})(pMaster As DataTable, pDetail As DataTable, pList As IList) As IList
            Return Read(Of T)(pMaster, pDetail, "OrderNo", pList)
        End Function

        ''' <summary>Posts the valid orders of a list (numbering the new ones); returns their numbers.</summary>
        Protected Shared Function PostOrders(Of T As OrderDoc)(pList As IEnumerable(Of T)) As List(Of String)
            Return Post(pList.Cast(Of ImportDoc)(), GetType(T).Name, "OrderNo")
        End Function
    End Class

End Namespace
