' velvatix.BO core: DataTableDecorator as its callers in velvatix.UI use it; members that no job reaches yet say what they are for.

Namespace BO

    Partial Public Class DataTableDecorator

        Public Sub New()
        End Sub

        Public Shared Function AddImageColumns(ParamArray args As Object()) As Object
            Throw New NotImplementedException("DataTableDecorator.AddImageColumns: add image columns")
        End Function
    End Class

End Namespace
