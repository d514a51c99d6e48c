' velvatix.BO Gadget: ContextMenuURLCommand as its callers in velvatix.UI use it; members that no job reaches yet say what they are for.

Namespace BO.Gadget

    Partial Public Class ContextMenuURLCommand

        Public Sub New()
        End Sub

        Public Sub New(ParamArray args As Object())
            Throw New NotImplementedException("ContextMenuURLCommand: building a context menu urlcommand from given values")
        End Sub
    End Class

End Namespace
