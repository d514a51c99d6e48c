' velvatix.BO LA: J as its callers in velvatix.UI use it; members that no job reaches yet say what they are for.

Namespace BO.LA

    Partial Public Class J

        Public Sub New()
        End Sub

        Public Shared Function GetHoldJ(ParamArray args As Object()) As Object
            Throw New NotImplementedException("J.GetHoldJ: get hold j")
        End Function

        Public Function Post(ParamArray args As Object()) As Object
            Throw New NotImplementedException("J.Post: post")
        End Function

        Public Function PostRough(ParamArray args As Object()) As Object
            Throw New NotImplementedException("J.PostRough: post rough")
        End Function

        Public Function RecalculateBalance(ParamArray args As Object()) As Object
            Throw New NotImplementedException("J.RecalculateBalance: recalculate balance")
        End Function
    End Class

End Namespace
