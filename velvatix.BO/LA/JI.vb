' velvatix.BO LA: JI as its callers in velvatix.UI use it; members that no job reaches yet say what they are for.

Namespace BO.LA

    Partial Public Class JI

        Public Sub New()
        End Sub

        Public Property Count As Object

        Public Property Hold As Object

        Public Shared Function Import(ParamArray args As Object()) As Object
            Throw New NotImplementedException("JI.Import: import")
        End Function

        Public Property IsValid As Object

        Public Property LDG As Object

        Public Function Post(ParamArray args As Object()) As Object
            Throw New NotImplementedException("JI.Post: post")
        End Function

        Public Function PostRough(ParamArray args As Object()) As Object
            Throw New NotImplementedException("JI.PostRough: post rough")
        End Function
    End Class

End Namespace
