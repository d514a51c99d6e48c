' velvatix.BO HR: ADH as its callers in velvatix.UI use it; members that no job reaches yet say what they are for.

Namespace BO.HR

    Partial Public Class ADH

        Public Sub New()
        End Sub

        Public Sub New(arg0 As Object, ParamArray args As Object())
            Throw New NotImplementedException("ADH: building a adh from given values")
        End Sub

        Public Shared Function ImportFromDataTable(ParamArray args As Object()) As Object
            Throw New NotImplementedException("ADH.ImportFromDataTable: import from data table")
        End Function

        Public Shared Function ImportFromExcelFile(ParamArray args As Object()) As Object
            Throw New NotImplementedException("ADH.ImportFromExcelFile: import from excel file")
        End Function

        Public Property IsValid As Object
    End Class

End Namespace
