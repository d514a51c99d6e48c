' velvatix.BO LA: LQ as its callers in velvatix.UI use it; members that no job reaches yet say what they are for.

Namespace BO.LA

    Partial Public Class LQ

        Public Sub New()
        End Sub

        Public Property Allocation As Object
    End Class

End Namespace
