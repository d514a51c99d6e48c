' velvatix.BO PI: MIWrapper as its callers in velvatix.UI use it; members that no job reaches yet say what they are for.

Namespace BO.PI

    Partial Public Class MIWrapper

        Public Sub New()
        End Sub

        Public Property _MI As Object

        Public Property _Source As Object
    End Class

End Namespace
