' velvatix.BO DM: DMD as its callers in velvatix.UI use it; members that no job reaches yet say what they are for.

Namespace BO.DM

    Partial Public Class DMD

        Public Sub New()
        End Sub

        Public Shared Property GetDMDInfo As Object
    End Class

End Namespace
