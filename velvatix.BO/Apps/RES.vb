' velvatix.BO Apps: RES as its callers in velvatix.UI use it; members that no job reaches yet say what they are for.

Namespace BO.Apps

    Partial Public Class RES

        Public Sub New()
        End Sub

        Public Sub New(arg0 As Object, ParamArray args As Object())
            Throw New NotImplementedException("RES: building a res from given values")
        End Sub

        Public Shared Function DeleteRES(ParamArray args As Object()) As Object
            Throw New NotImplementedException("RES.DeleteRES: delete res")
        End Function

        Public Shared Function GetRES(ParamArray args As Object()) As Object
            Throw New NotImplementedException("RES.GetRES: get res")
        End Function
    End Class

End Namespace
