' velvatix.BO core: LinkSources as its callers in velvatix.UI use it; members that no job reaches yet say what they are for.

Namespace BO

    Partial Public Class LinkSources

        Public Sub New()
        End Sub

        Public Sub New(ParamArray args As Object())
            Throw New NotImplementedException("LinkSources: building a link sources from given values")
        End Sub
    End Class

End Namespace
