' velvatix.BO core: RFMSCRepository as its callers in velvatix.UI use it; members that no job reaches yet say what they are for.

Namespace BO

    Partial Public Class RFMSCRepository

        Public Sub New()
        End Sub

        Public Sub New(ParamArray args As Object())
            Throw New NotImplementedException("RFMSCRepository: building a rfmscrepository from given values")
        End Sub

        Public Function DeleteItem(ParamArray args As Object()) As Object
            Throw New NotImplementedException("RFMSCRepository.DeleteItem: delete item")
        End Function

        Public Function LoadFromRepository(ParamArray args As Object()) As Object
            Throw New NotImplementedException("RFMSCRepository.LoadFromRepository: load from repository")
        End Function

        Public Function SaveToRepository(ParamArray args As Object()) As Object
            Throw New NotImplementedException("RFMSCRepository.SaveToRepository: save to repository")
        End Function

        Public Function SaveToRepositoryWithLookup(ParamArray args As Object()) As Object
            Throw New NotImplementedException("RFMSCRepository.SaveToRepositoryWithLookup: save to repository with lookup")
        End Function
    End Class

End Namespace
