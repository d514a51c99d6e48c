' velvatix.BO PS: VOCA as its callers in velvatix.UI use it; members that no job reaches yet say what they are for.

Namespace BO.PS

    Partial Public Class VOCA

        Public Sub New()
        End Sub

        Public Sub New(arg0 As Object, ParamArray args As Object())
            Throw New NotImplementedException("VOCA: building a voca from given values")
        End Sub

        Public Shared Function DeleteVOCA(ParamArray args As Object()) As Object
            Throw New NotImplementedException("VOCA.DeleteVOCA: delete voca")
        End Function

        Public Property VocaItem As Object
    End Class

End Namespace
