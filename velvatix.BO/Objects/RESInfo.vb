' velvatix.BO core: RESInfo as its callers in velvatix.UI use it; members that no job reaches yet say what they are for.

Namespace BO

    Partial Public Class RESInfo

        Public Sub New()
        End Sub

        Public Sub New(arg0 As Object, ParamArray args As Object())
            Throw New NotImplementedException("RESInfo: building a resinfo from given values")
        End Sub

        Public Property Code As Object

        Public Property ResourceType As Object
    End Class

End Namespace
