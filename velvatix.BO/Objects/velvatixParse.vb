' velvatix.BO core: velvatixParse as its callers in velvatix.UI use it; members that no job reaches yet say what they are for.

Namespace BO

    Partial Public Class velvatixParse

        Public Sub New()
        End Sub

        Public Sub New(ParamArray args As Object())
            Throw New NotImplementedException("velvatixParse: building a velvatix parse from given values")
        End Sub

        Public Function Parse(ParamArray args As Object()) As Object
            Throw New NotImplementedException("velvatixParse.Parse: parse")
        End Function
    End Class

End Namespace
