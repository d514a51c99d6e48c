' velvatix.BO SO: SOHList as its callers in velvatix.UI use it; members that no job reaches yet say what they are for.

Namespace BO.SO

    Partial Public Class SOHList
        Inherits List(Of Object)

        Public Sub New()
        End Sub

        Public Sub New(ParamArray args As Object())
            Throw New NotImplementedException("SOHList: building a sohlist from given values")
        End Sub
    End Class

End Namespace
