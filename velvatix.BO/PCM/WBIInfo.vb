' velvatix.BO PCM: WBIInfo as its callers in velvatix.UI use it; members that no job reaches yet say what they are for.

Namespace BO.PCM

    Partial Public Class WBIInfo

        Public Sub New()
        End Sub

        Public Property Level As Object
    End Class

End Namespace
