' velvatix.BO PO: PRHList, the purchase receipts an import command posts.

Namespace BO.PO

    Partial Public Class PRHList
        Inherits List(Of PRH)

        ''' <summary>Posts the valid orders (pAll is kept for the common signature); returns their numbers.</summary>
        Public Function PostRevision(pAll As Boolean) As List(Of String)
            Return PRH.PostDocs(Me)
        End Function
    End Class

End Namespace
