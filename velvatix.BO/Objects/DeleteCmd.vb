' velvatix.BO core: DeleteCmd as its callers in velvatix.UI use it; members that no job reaches yet say what they are for.

Namespace BO

    Partial Public Class DeleteCmd

        Public Sub New()
        End Sub

        Public Shared Function Delete(ParamArray args As Object()) As Object
            Throw New NotImplementedException("DeleteCmd.Delete: delete")
        End Function
    End Class

End Namespace
