' velvatix.BO LA: NCInfo as its callers in velvatix.UI use it; members that no job reaches yet say what they are for.

Namespace BO.LA

    Partial Public Class NCInfo

        Public Sub New()
        End Sub

        Public Sub New(arg0 As Object, ParamArray args As Object())
            Throw New NotImplementedException("NCInfo: building a ncinfo from given values")
        End Sub

        Public Property Category As Object
    End Class

End Namespace
