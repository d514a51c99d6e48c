' velvatix.BO core: NDInfo as its callers in velvatix.UI use it; members that no job reaches yet say what they are for.

Namespace BO

    Partial Public Class NDInfo

        Public Sub New()
        End Sub

        Public Property Category As Object

        Public Property Description As Object
    End Class

End Namespace
