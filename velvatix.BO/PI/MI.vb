' velvatix.BO PI: MI as its callers in velvatix.UI use it; members that no job reaches yet say what they are for.

Namespace BO.PI

    Partial Public Class MI

        Public Sub New()
        End Sub

        Public Property Count As Object

        Public Property Hold As Object

        Public Shared Function Import(ParamArray args As Object()) As Object
            Throw New NotImplementedException("MI.Import: import")
        End Function

        Public Property IsValid As Object

        Public Function Post(ParamArray args As Object()) As Object
            Throw New NotImplementedException("MI.Post: post")
        End Function
    End Class

End Namespace
