' velvatix.BO PO: POH, a purchase order as the POHI import command (UCBase) reads and posts it.

Namespace BO.PO

    ''' <summary>A purchase order (table "POH", its lines in "POHLine") of a supplier.</summary>
    Partial Public Class POH
        Inherits OrderDoc

        Public Property SuppCode As String

        Protected Overrides ReadOnly Property PartyField As String
            Get
                Return NameOf(SuppCode)
            End Get
        End Property

        ''' <summary>One order per header row; detail rows join the order with the same OrderNo.</summary>
        Public Shared Function ImportFromDataTable(pMaster As DataTable, pDetail As DataTable) As POHList
            Return CType(ReadOrders(Of POH)(pMaster, pDetail, New POHList), POHList)
        End Function

        Friend Shared Function PostDocs(pList As POHList) As List(Of String)
            Return PostOrders(pList)
        End Function
    End Class

End Namespace
