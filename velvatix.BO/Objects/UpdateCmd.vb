' velvatix.BO core: UpdateCmd as its callers in velvatix.UI use it; members that no job reaches yet say what they are for.

Namespace BO

    Partial Public Class UpdateCmd

        Public Sub New()
        End Sub

        Public Shared Function InsertUpdate(ParamArray args As Object()) As Object
            Throw New NotImplementedException("UpdateCmd.InsertUpdate: insert update")
        End Function

        Public Shared Function Update(ParamArray args As Object()) As Object
            Throw New NotImplementedException("UpdateCmd.Update: update")
        End Function

        Public Shared Function UpdateObj(ParamArray args As Object()) As Object
            Throw New NotImplementedException("UpdateCmd.UpdateObj: update obj")
        End Function
    End Class

End Namespace
