' velvatix.BO core: GridInitialLayout as its callers in velvatix.UI use it; members that no job reaches yet say what they are for.

Namespace BO

    Partial Public Class GridInitialLayout

        Public Sub New()
        End Sub

        Public Sub New(ParamArray args As Object())
            Throw New NotImplementedException("GridInitialLayout: building a grid initial layout from given values")
        End Sub

        Public Shared Function GetGridExColById(ParamArray args As Object()) As Object
            Throw New NotImplementedException("GridInitialLayout.GetGridExColById: get grid ex col by id")
        End Function
    End Class

End Namespace
