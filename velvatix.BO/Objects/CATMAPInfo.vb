' velvatix.BO core: CATMAPInfo as its callers in velvatix.UI use it; members that no job reaches yet say what they are for.

Namespace BO

    Partial Public Class CATMAPInfo

        Public Sub New()
        End Sub

        Public Property FieldHeader As Object
    End Class

End Namespace
