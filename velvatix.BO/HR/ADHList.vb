' velvatix.BO HR: ADHList, the advances an import part shows and posts.

Namespace BO.HR

    Partial Public Class ADHList
        Inherits List(Of ADH)

        ''' <summary>Posts the valid advances (all of them are checked; pAll is kept for the common signature); returns their numbers.</summary>
        Public Function PostRevision(pAll As Boolean) As List(Of String)
            Return ADH.PostDocs(Me)
        End Function
    End Class

    Partial Public Class ADH
        Friend Shared Function PostDocs(pList As ADHList) As List(Of String)
            Return Post(pList, "ADH", "AdvNo")
        End Function
    End Class

End Namespace
