' velvatix.BO SO: SOHList, the sales orders an import command posts.

Namespace BO.SO

    Partial Public Class SOHList
        Inherits List(Of SOH)

        ''' <summary>Posts the valid orders (pAll is kept for the common signature); returns their numbers.</summary>
        Public Function PostRevision(pAll As Boolean) As List(Of String)
            Return SOH.PostDocs(Me)
        End Function
    End Class

End Namespace
