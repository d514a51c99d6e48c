' velvatix.BO core: ICONInfo as its callers in velvatix.UI use it; members that no job reaches yet say what they are for.

Namespace BO

    Partial Public Class ICONInfo

        Public Sub New()
        End Sub

        Public Sub New(arg0 As Object, ParamArray args As Object())
            Throw New NotImplementedException("ICONInfo: building a iconinfo from given values")
        End Sub
    End Class

End Namespace
