' velvatix.BO core: SQLCommander as its callers in velvatix.UI use it; members that no job reaches yet say what they are for.

Namespace BO

    Partial Public Class SQLCommander

        Public Sub New()
        End Sub

        Public Shared Function RunInsertUpdate(ParamArray args As Object()) As Object
            Throw New NotImplementedException("SQLCommander.RunInsertUpdate: run insert update")
        End Function
    End Class

End Namespace
