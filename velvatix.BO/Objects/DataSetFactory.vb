' velvatix.BO core: DataSetFactory as its callers in velvatix.UI use it; members that no job reaches yet say what they are for.

Namespace BO

    Partial Public Class DataSetFactory

        Public Sub New()
        End Sub

        Public Shared Function GetFakeDataset(ParamArray args As Object()) As Object
            Throw New NotImplementedException("DataSetFactory.GetFakeDataset: get fake dataset")
        End Function
    End Class

End Namespace
