' velvatix.BO PS: VOCAs as its callers in velvatix.UI use it; members that no job reaches yet say what they are for.

Namespace BO.PS

    Partial Public Class VOCAs
        Inherits List(Of Object)

        Public Sub New()
        End Sub

        Public Sub New(arg0 As Object, ParamArray args As Object())
            Throw New NotImplementedException("VOCAs: building a vocas from given values")
        End Sub

        Public Shared Property EmptyVOCAs As Object

        Public Shared Function GetVOCAs(ParamArray args As Object()) As Object
            Throw New NotImplementedException("VOCAs.GetVOCAs: get vocas")
        End Function

        Public Shared Function InvalidateCache(ParamArray args As Object()) As Object
            Throw New NotImplementedException("VOCAs.InvalidateCache: invalidate cache")
        End Function

        Public Shared Function ReadVocas(ParamArray args As Object()) As Object
            Throw New NotImplementedException("VOCAs.ReadVocas: read vocas")
        End Function

        Public Property ToXML As Object
    End Class

End Namespace
