' velvatix.BO core: DataSetFactory as its callers in velvatix.UI use it; members that no job reaches yet say what they are for.

Namespace BO

    Partial Public Class DataSetFactory

        Public Sub New()
        End Sub

        Public Sub New(ParamArray args As Object())
            Throw New NotImplementedException("DataSetFactory: building a data set factory from given values")
        End Sub
    End Class

End Namespace
