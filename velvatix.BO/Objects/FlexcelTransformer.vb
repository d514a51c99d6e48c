' velvatix.BO core: FlexcelTransformer as its callers in velvatix.UI use it; members that no job reaches yet say what they are for.

Namespace BO

    Partial Public Class FlexcelTransformer

        Public Sub New()
        End Sub

        Public Shared Function Transform(ParamArray args As Object()) As Object
            Throw New NotImplementedException("FlexcelTransformer.Transform: transform")
        End Function
    End Class

End Namespace
