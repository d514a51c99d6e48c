' velvatix.BO PO: PRH as its callers in velvatix.UI use it; members that no job reaches yet say what they are for.

Namespace BO.PO

    Partial Public Class PRH

        Public Sub New()
        End Sub

        Public Shared Function ImportFromDataTable(ParamArray args As Object()) As Object
            Throw New NotImplementedException("PRH.ImportFromDataTable: import from data table")
        End Function

        Public Property IsValid As Object
    End Class

End Namespace
