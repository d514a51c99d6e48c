' velvatix.BO PO: PRH, a purchase receipt as the PRHI import command (UCBase) reads and posts it.

Namespace BO.PO

    ''' <summary>A purchase receipt (table "PRH", its lines in "PRHLine") of a supplier.</summary>
    Partial Public Class PRH
        Inherits OrderDoc

        Public Property SuppCode As String

        Protected Overrides ReadOnly Property PartyField As String
            Get
                Return NameOf(SuppCode)
            End Get
        End Property

        ''' <summary>One order per header row; detail rows join the order with the same OrderNo.</summary>
        Public Shared Function ImportFromDataTable(pMaster As DataTable, pDetail As DataTable) As PRHList
            Return CType(ReadOrders(Of PRH)(pMaster, pDetail, New PRHList), PRHList)
        End Function

        Friend Shared Function PostDocs(pList As PRHList) As List(Of String)
            Return PostOrders(pList)
        End Function
    End Class

End Namespace
