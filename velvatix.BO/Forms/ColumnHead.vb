' velvatix.BO Forms: ColumnHead as its callers in velvatix.UI use it; members that no job reaches yet say what they are for.

Namespace BO.Forms

    Partial Public Class ColumnHead

        Public Sub New()
        End Sub

    End Class

End Namespace
