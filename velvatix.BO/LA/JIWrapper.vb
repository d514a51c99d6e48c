' velvatix.BO LA: JIWrapper as its callers in velvatix.UI use it; members that no job reaches yet say what they are for.

Namespace BO.LA

    Partial Public Class JIWrapper

        Public Sub New()
        End Sub

        Public Property _JI As Object

        Public Property _Source As Object
    End Class

End Namespace
