' velvatix.BO core: CMDInfo as its callers in velvatix.UI use it; members that no job reaches yet say what they are for.

Namespace BO

    Partial Public Class CMDInfo

        Public Property ButtonName As Object

        Public Property CallingPoint As Object

        Public Property CanExecute As Object

        Public Shared Property CanRunScript As Object

        Public Property CmdContext As Object

        Public Property CmdGroup As Object

        Public Property CmdId As Object

        Public Property CmdSequence As Object

        Public Property CmdText As Object

        Public Property DbConnection As Object

        Public Property Descriptn As Object

        Public Shared Function GetDashboardCMDInfo(ParamArray args As Object()) As Object
            Throw New NotImplementedException("CMDInfo.GetDashboardCMDInfo: get dashboard cmdinfo")
        End Function

        Public Shared Function GetSQLCMDInfo(ParamArray args As Object()) As Object
            Throw New NotImplementedException("CMDInfo.GetSQLCMDInfo: get sqlcmdinfo")
        End Function

        Public Property GetTemplateName As Object

        Public Property IconName As Object

        Public Property IsSuspended As Object

        Public Function Log(ParamArray args As Object()) As Object
            Throw New NotImplementedException("CMDInfo.Log: log")
        End Function

        Public Function MyCommand(ParamArray args As Object()) As Object
            Throw New NotImplementedException("CMDInfo.MyCommand: my command")
        End Function

        Public Property NameRange As Object

        Public Property NeedToAskUser As Object

        Public Function ParseAndMergeParams(ParamArray args As Object()) As Object
            Throw New NotImplementedException("CMDInfo.ParseAndMergeParams: parse and merge params")
        End Function

        Public Property RefreshAfterRunning As Object

        Public Property ReportOutput As Object

        Public Property SaveReport As Object

        Public Function SendMail(ParamArray args As Object()) As Object
            Throw New NotImplementedException("CMDInfo.SendMail: send mail")
        End Function

        Public Function SendMail_DataTable(ParamArray args As Object()) As Object
            Throw New NotImplementedException("CMDInfo.SendMail_DataTable: send mail data table")
        End Function

        Public Function SendMail_List(ParamArray args As Object()) As Object
            Throw New NotImplementedException("CMDInfo.SendMail_List: send mail list")
        End Function

        Public Property Status As Object

        Public Property Template As Object
    End Class

End Namespace
