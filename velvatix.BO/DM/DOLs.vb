' velvatix.BO DM: DOLs as its callers in velvatix.UI use it; members that no job reaches yet say what they are for.

Namespace BO.DM

    Partial Public Class DOLs
        Inherits List(Of Object)

        Public Sub New()
        End Sub

        Public Shared Function GetNumberOfDOLs_ByReference(ParamArray args As Object()) As Object
            Throw New NotImplementedException("DOLs.GetNumberOfDOLs_ByReference: get number of dols by reference")
        End Function
    End Class

End Namespace
