' velvatix.BO core: RDInfo as its callers in velvatix.UI use it; members that no job reaches yet say what they are for.

Namespace BO

    Partial Public Class RDInfo

        Public Sub New()
        End Sub

        Public Property OutputFormat As Object
    End Class

End Namespace
