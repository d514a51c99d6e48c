' velvatix.BO core: DBLInfo as its callers in velvatix.UI use it; members that no job reaches yet say what they are for.

Namespace BO

    Partial Public Class DBLInfo

        Public Sub New()
        End Sub

    End Class

End Namespace
