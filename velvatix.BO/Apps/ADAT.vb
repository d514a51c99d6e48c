' velvatix.BO Apps: ADAT as its callers in velvatix.UI use it; members that no job reaches yet say what they are for.

Namespace BO.Apps

    Partial Public Class ADAT

        Public Sub New()
        End Sub

        Public Shared Function CreateAndSaveADAT(ParamArray args As Object()) As Object
            Throw New NotImplementedException("ADAT.CreateAndSaveADAT: create and save adat")
        End Function

        Public Shared Function DeleteADAT(ParamArray args As Object()) As Object
            Throw New NotImplementedException("ADAT.DeleteADAT: delete adat")
        End Function

        Public Shared Function GetADAT(ParamArray args As Object()) As Object
            Throw New NotImplementedException("ADAT.GetADAT: get adat")
        End Function

        Public Shared Function PinShortCmd(ParamArray args As Object()) As Object
            Throw New NotImplementedException("ADAT.PinShortCmd: pin short cmd")
        End Function
    End Class

End Namespace
