' velvatix.BO SO: SOH as its callers in velvatix.UI use it; members that no job reaches yet say what they are for.

Namespace BO.SO

    Partial Public Class SOH

        Public Sub New()
        End Sub

        Public Shared Function ImportFromDataTable(ParamArray args As Object()) As Object
            Throw New NotImplementedException("SOH.ImportFromDataTable: import from data table")
        End Function

        Public Property IsValid As Object
    End Class

End Namespace
