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

        ''' <summary>The command to run: the shortcut of CmdText (before "?"), e.g. "Update", "Mail" or a part's shortcut.</summary>
        Public Function MyCommand() As String
            Dim t = Convert.ToString(CmdText)
            Return If(t.Contains("?"), t.Substring(0, t.IndexOf("?"c)), t).Trim()
        End Function

        Public Property NameRange As Object

        Public Property NeedToAskUser As Object

        ''' <summary>The arguments of CmdText ("k=v&amp;..."), with the values the user gave (P0..P10) over them.</summary>
        Public Function ParseAndMergeParams(pParams As Dictionary(Of String, String)) As Dictionary(Of String, String)
            Dim t = Convert.ToString(CmdText)
            Dim dic As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
            If t.Contains("?") Then dic = New Dictionary(Of String, String)(velvatix.Helper.spcExtensions.SplitToParaDic(t.Substring(t.IndexOf("?"c) + 1), False), StringComparer.OrdinalIgnoreCase)
            If pParams IsNot Nothing Then
                For Each kv In pParams
                    dic(kv.Key) = kv.Value
                Next
            End If
            Return dic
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

        ''' <summary>The command's id: a command picked from a list gives its id back (ValueSelector.SelectID).</summary>
        Public Overrides Function ToString() As String
            Return Convert.ToString(CmdId)
        End Function
    End Class

End Namespace
