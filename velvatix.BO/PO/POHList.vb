' velvatix.BO PO: POHList, the purchase orders an import command posts.

Namespace BO.PO

    Partial Public Class POHList
        Inherits List(Of POH)

        ''' <summary>Posts the valid orders (pAll is kept for the common signature); returns their numbers.</summary>
        Public Function PostRevision(pAll As Boolean) As List(Of String)
            Return POH.PostDocs(Me)
        End Function
    End Class

End Namespace
