' velvatix.BO Apps: ResourceRepository as its callers in velvatix.UI use it; members that no job reaches yet say what they are for.

Namespace BO.Apps

    Partial Public Class ResourceRepository

        Public Sub New()
        End Sub

        Public Sub New(arg0 As Object, ParamArray args As Object())
            Throw New NotImplementedException("ResourceRepository: building a resource repository from given values")
        End Sub

        Public Shared Function UploadImage(ParamArray args As Object()) As Object
            Throw New NotImplementedException("ResourceRepository.UploadImage: upload image")
        End Function
    End Class

End Namespace
