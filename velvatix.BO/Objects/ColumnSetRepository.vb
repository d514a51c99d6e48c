' velvatix.BO core: ColumnSetRepository as its callers in velvatix.UI use it; members that no job reaches yet say what they are for.

Namespace BO

    Partial Public Class ColumnSetRepository

        Public Sub New()
        End Sub

        Public Sub New(ParamArray args As Object())
            Throw New NotImplementedException("ColumnSetRepository: building a column set repository from given values")
        End Sub

        Public Function DataExists(ParamArray args As Object()) As Object
            Throw New NotImplementedException("ColumnSetRepository.DataExists: data exists")
        End Function

        Public Function GetColumnSetFromServer(ParamArray args As Object()) As Object
            Throw New NotImplementedException("ColumnSetRepository.GetColumnSetFromServer: get column set from server")
        End Function
    End Class

End Namespace
