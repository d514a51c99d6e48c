' velvatix.BO Forms: ExcelUIInfo as its callers in velvatix.UI use it; members that no job reaches yet say what they are for.

Namespace BO.Forms

    Partial Public Class ExcelUIInfo

        Public Sub New()
        End Sub

        Public Property Name As Object
    End Class

End Namespace
