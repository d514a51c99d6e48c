' velvatix.BO LA: NA as its callers in velvatix.UI use it; members that no job reaches yet say what they are for.

Namespace BO.LA

    Partial Public Class NA

        Public Sub New()
        End Sub

        Public Sub New(arg0 As Object, ParamArray args As Object())
            Throw New NotImplementedException("NA: building a na from given values")
        End Sub

        Public Function CloneNA(ParamArray args As Object()) As Object
            Throw New NotImplementedException("NA.CloneNA: clone na")
        End Function
    End Class

End Namespace
