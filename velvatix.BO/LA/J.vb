' velvatix.BO LA: J as its callers in velvatix.UI use it; members that no job reaches yet say what they are for.

Namespace BO.LA

    Partial Public Class J

        Public Sub New()
        End Sub

        Public Sub New(ParamArray args As Object())
            Throw New NotImplementedException("J: building a j from given values")
        End Sub
    End Class

End Namespace
