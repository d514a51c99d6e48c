' velvatix.BO core: RefDataImporter as its callers in velvatix.UI use it; members that no job reaches yet say what they are for.

Namespace BO

    Partial Public Class RefDataImporter

        Public Sub New()
        End Sub

        Public Sub New(ParamArray args As Object())
            Throw New NotImplementedException("RefDataImporter: building a ref data importer from given values")
        End Sub
    End Class

End Namespace
