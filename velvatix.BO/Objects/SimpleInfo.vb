' velvatix.BO core: SimpleInfo as its callers in velvatix.UI use it; members that no job reaches yet say what they are for.

Namespace BO

    Partial Public Class SimpleInfo

        Public Sub New()
        End Sub

        Public Property Code As Object
    End Class

End Namespace
