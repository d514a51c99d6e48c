' velvatix.BO core: LookupEditInfo as its callers in velvatix.UI use it; members that no job reaches yet say what they are for.

Namespace BO

    Partial Public Class LookupEditInfo

        Public Sub New()
        End Sub

        Public Property Description As Object

        Public Property Id As Object

        Public Property IsMultivalue As Object

        Public Property LookupCode As Object

        Public Property PresetValue As Object
    End Class

End Namespace
