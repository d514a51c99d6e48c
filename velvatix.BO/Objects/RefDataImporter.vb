' velvatix.BO core: RefDataImporter as its callers in velvatix.UI use it; members that no job reaches yet say what they are for.

Namespace BO

    Partial Public Class RefDataImporter

        Public Sub New()
        End Sub

        Public Sub New(arg0 As Object, ParamArray args As Object())
            Throw New NotImplementedException("RefDataImporter: building a ref data importer from given values")
        End Sub

        Public Shared Function Import(ParamArray args As Object()) As Object
            Throw New NotImplementedException("RefDataImporter.Import: import")
        End Function

        Public Shared Function InvalidateCache(ParamArray args As Object()) As Object
            Throw New NotImplementedException("RefDataImporter.InvalidateCache: invalidate cache")
        End Function

        Public Function ReadDataTable(ParamArray args As Object()) As Object
            Throw New NotImplementedException("RefDataImporter.ReadDataTable: read data table")
        End Function

        Public Function TransferIn(ParamArray args As Object()) As Object
            Throw New NotImplementedException("RefDataImporter.TransferIn: transfer in")
        End Function

        Public Property _insert As Object

        Public Property _update As Object
    End Class

End Namespace
