' velvatix.BO PI: M as its callers in velvatix.UI use it; members that no job reaches yet say what they are for.

Namespace BO.PI

    Partial Public Class M

        Public Sub New()
        End Sub

    End Class

End Namespace
