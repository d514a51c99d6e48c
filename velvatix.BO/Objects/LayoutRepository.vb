' velvatix.BO core: LayoutRepository as its callers in velvatix.UI use it; members that no job reaches yet say what they are for.

Namespace BO

    Partial Public Class LayoutRepository

        Public Sub New()
        End Sub

        Public Sub New(ParamArray args As Object())
            Throw New NotImplementedException("LayoutRepository: building a layout repository from given values")
        End Sub

        Public Function GetLayout(ParamArray args As Object()) As Object
            Throw New NotImplementedException("LayoutRepository.GetLayout: get layout")
        End Function

        Public Function ResetLayout(ParamArray args As Object()) As Object
            Throw New NotImplementedException("LayoutRepository.ResetLayout: reset layout")
        End Function

        Public Function UploadLayout(ParamArray args As Object()) As Object
            Throw New NotImplementedException("LayoutRepository.UploadLayout: upload layout")
        End Function
    End Class

End Namespace
