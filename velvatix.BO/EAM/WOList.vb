' velvatix.BO EAM: WOList, the work orders an import part shows and posts.

Namespace BO.EAM

    Partial Public Class WOList
        Inherits List(Of WO)

        ''' <summary>Posts the valid work orders (pAll is kept for the common signature); returns their numbers.</summary>
        Public Function PostRevision(pAll As Boolean) As List(Of String)
            Return WO.PostDocs(Me)
        End Function
    End Class

End Namespace
