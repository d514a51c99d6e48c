' velvatix.BO core: ResourceProxy as its callers in velvatix.UI use it; members that no job reaches yet say what they are for.

Namespace BO

    Partial Public Class ResourceProxy

        Public Sub New()
        End Sub

        Public Sub New(ParamArray args As Object())
            Throw New NotImplementedException("ResourceProxy: building a resource proxy from given values")
        End Sub

        Public Shared Function GetImg(ParamArray args As Object()) As Object
            Throw New NotImplementedException("ResourceProxy.GetImg: get img")
        End Function
    End Class

End Namespace
