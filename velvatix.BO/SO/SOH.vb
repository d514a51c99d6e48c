' velvatix.BO SO: SOH, a sales order as the SOHI import command (UCBase) reads and posts it.

Namespace BO.SO

    ''' <summary>A sales order (table "SOH", its lines in "SOHLine") of a customer.</summary>
    Partial Public Class SOH
        Inherits OrderDoc

        Public Property CustCode As String

        Protected Overrides ReadOnly Property PartyField As String
            Get
                Return NameOf(CustCode)
            End Get
        End Property

        ''' <summary>One order per header row; detail rows join the order with the same OrderNo.</summary>
        Public Shared Function ImportFromDataTable(pMaster As DataTable, pDetail As DataTable) As SOHList
            Return CType(ReadOrders(Of SOH)(pMaster, pDetail, New SOHList), SOHList)
        End Function

        Friend Shared Function PostDocs(pList As SOHList) As List(Of String)
            Return PostOrders(pList)
        End Function
    End Class

End Namespace
