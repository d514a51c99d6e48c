' velvatix.BO core: BandReader as its callers in velvatix.UI use it; members that no job reaches yet say what they are for.

Namespace BO

    Partial Public Class BandReader

        Public Sub New()
        End Sub

        Public Sub New(arg0 As Object, ParamArray args As Object())
            Throw New NotImplementedException("BandReader: building a band reader from given values")
        End Sub

        Public Function GetHeaders(ParamArray args As Object()) As Object
            Throw New NotImplementedException("BandReader.GetHeaders: get headers")
        End Function
    End Class

End Namespace
