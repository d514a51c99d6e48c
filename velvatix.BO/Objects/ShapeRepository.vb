' velvatix.BO core: ShapeRepository as its callers in velvatix.UI use it; members that no job reaches yet say what they are for.

Namespace BO

    Partial Public Class ShapeRepository

        Public Sub New()
        End Sub

        Public Sub New(arg0 As Object, ParamArray args As Object())
            Throw New NotImplementedException("ShapeRepository: building a shape repository from given values")
        End Sub

        Public Shared Function DeleteShape(ParamArray args As Object()) As Object
            Throw New NotImplementedException("ShapeRepository.DeleteShape: delete shape")
        End Function

        Public Shared Function GetShape(ParamArray args As Object()) As Object
            Throw New NotImplementedException("ShapeRepository.GetShape: get shape")
        End Function

        Public Shared Function GetShapeData(ParamArray args As Object()) As Object
            Throw New NotImplementedException("ShapeRepository.GetShapeData: get shape data")
        End Function

        Public Shared Function UploadShape(ParamArray args As Object()) As Object
            Throw New NotImplementedException("ShapeRepository.UploadShape: upload shape")
        End Function
    End Class

End Namespace
