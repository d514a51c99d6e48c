' velvatix.BO LA: JLine as its callers in velvatix.UI use it; members that no job reaches yet say what they are for.

Namespace BO.LA

    Partial Public Class JLine

        Public Sub New()
        End Sub

    End Class

End Namespace
