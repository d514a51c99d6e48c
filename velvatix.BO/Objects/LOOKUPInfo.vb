' velvatix.BO core: LOOKUPInfo as its callers in velvatix.UI use it; members that no job reaches yet say what they are for.

Namespace BO

    Partial Public Class LOOKUPInfo

        Public Sub New()
        End Sub

        Public Sub New(arg0 As Object, ParamArray args As Object())
            Throw New NotImplementedException("LOOKUPInfo: building a lookupinfo from given values")
        End Sub

        Public Property LookupCategory As Object
    End Class

End Namespace
