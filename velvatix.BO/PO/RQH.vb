' velvatix.BO PO: RQH, a requisition as the RQHI import command (UCBase) reads and posts it.

Namespace BO.PO

    ''' <summary>A requisition (table "RQH", its lines in "RQHLine") of a requester.</summary>
    Partial Public Class RQH
        Inherits OrderDoc

        Public Property RequestBy As String

        Protected Overrides ReadOnly Property PartyField As String
            Get
                Return NameOf(RequestBy)
            End Get
        End Property

        ''' <summary>One order per header row; detail rows join the order with the same OrderNo.</summary>
        Public Shared Function ImportFromDataTable(pMaster As DataTable, pDetail As DataTable) As RQHList
            Return CType(ReadOrders(Of RQH)(pMaster, pDetail, New RQHList), RQHList)
        End Function

        Friend Shared Function PostDocs(pList As RQHList) As List(Of String)
            Return PostOrders(pList)
        End Function
    End Class

End Namespace
