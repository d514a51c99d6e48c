' velvatix.BO DM: DOL as its callers in velvatix.UI use it; members that no job reaches yet say what they are for.

Namespace BO.DM

    Partial Public Class DOL

        Public Sub New()
        End Sub

        Public Function ApplyEdit(ParamArray args As Object()) As Object
            Throw New NotImplementedException("DOL.ApplyEdit: apply edit")
        End Function

        Public Property DocId As Object

        Public Shared Function NewDOL(ParamArray args As Object()) As Object
            Throw New NotImplementedException("DOL.NewDOL: new dol")
        End Function

        Public Property Reference As Object

        Public Function Save(ParamArray args As Object()) As Object
            Throw New NotImplementedException("DOL.Save: save")
        End Function

        Public Property TransType As Object
    End Class

End Namespace
