' velvatix.BO DM: DOC as its callers in velvatix.UI use it; members that no job reaches yet say what they are for.

Namespace BO.DM

    Partial Public Class DOC

        Public Sub New()
        End Sub

        Public Shared Function SubmitFile(ParamArray args As Object()) As Object
            Throw New NotImplementedException("DOC.SubmitFile: submit file")
        End Function
    End Class

End Namespace
