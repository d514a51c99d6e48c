' velvatix.BO PO: RQHList, the requisitions an import command posts.

Namespace BO.PO

    Partial Public Class RQHList
        Inherits List(Of RQH)

        ''' <summary>Posts the valid orders (pAll is kept for the common signature); returns their numbers.</summary>
        Public Function PostRevision(pAll As Boolean) As List(Of String)
            Return RQH.PostDocs(Me)
        End Function
    End Class

End Namespace
