' velvatix.BO Forms: URLCommand as its callers in velvatix.UI use it; members that no job reaches yet say what they are for.

Namespace BO.Forms

    Partial Public Class URLCommand

        Public Sub New()
        End Sub

        Public Property Command As Object

        Public Property CommandText As Object

        Public Property Confirmation As Object

        Public Property CreateCmdArgs As Object

        Public Property CreateSilentCmdArgs As Object

        Public Property DecoratedCommandText As Object

        Public Property RunImmediately As Object
    End Class

End Namespace
