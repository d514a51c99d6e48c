' velvatix.BO DM: DQ_ParamsBag as its callers in velvatix.UI use it; members that no job reaches yet say what they are for.

Namespace BO.DM

    Partial Public Class DQ_ParamsBag

        Public Sub New()
        End Sub

        Public Property Reference As Object

        Public Property TransType As Object
    End Class

End Namespace
