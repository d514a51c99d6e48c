' velvatix.BO core: DataTableExtensions as its callers in velvatix.UI use it; members that no job reaches yet say what they are for.

Namespace BO

    Partial Public Class DataTableExtensions

        Public Sub New()
        End Sub

        Public Sub New(ParamArray args As Object())
            Throw New NotImplementedException("DataTableExtensions: building a data table extensions from given values")
        End Sub
    End Class

End Namespace
