' velvatix.BO Apps: ADATInfo as its callers in velvatix.UI use it; members that no job reaches yet say what they are for.

Namespace BO.Apps

    Partial Public Class ADATInfo

        Public Sub New()
        End Sub

        Public Property Code As Object

        Public Function DataAccessGroup(ParamArray args As Object()) As Object
            Throw New NotImplementedException("ADATInfo.DataAccessGroup: data access group")
        End Function

        Public Property DataType As Object

        Public Function GetArgs(ParamArray args As Object()) As Object
            Throw New NotImplementedException("ADATInfo.GetArgs: get args")
        End Function

        Public Function GetDataByName(ParamArray args As Object()) As Object
            Throw New NotImplementedException("ADATInfo.GetDataByName: get data by name")
        End Function

        Public Property IsSystemTile As Object

        Public Property LineNo As Object
    End Class

End Namespace
