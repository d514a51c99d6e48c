' velvatix.BO core: LookupEditInfo as its callers in velvatix.UI use it; members that no job reaches yet say what they are for.

Namespace BO

    Partial Public Class LookupEditInfo

        Public Sub New()
        End Sub

        Public Sub New(ParamArray args As Object())
            Throw New NotImplementedException("LookupEditInfo: building a lookup edit info from given values")
        End Sub
    End Class

End Namespace
