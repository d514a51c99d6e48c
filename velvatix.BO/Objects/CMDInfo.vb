' velvatix.BO core: CMDInfo as its callers in velvatix.UI use it; members that no job reaches yet say what they are for.

Namespace BO

    Partial Public Class CMDInfo

        Public Property ButtonName As Object

        Public Property CallingPoint As Object

        ''' <summary>The command may run: it is neither closed (Status 1) nor suspended (Status 2).</summary>
        Public ReadOnly Property CanExecute As Boolean
            Get
                Return Not IsSuspended AndAlso Convert.ToString(Status) <> "1"
            End Get
        End Property

        ''' <summary>Whether the user may run SQL scripts: the permission "velvatix.BO.CMDInfo.RunScript".</summary>
        Public Shared ReadOnly Property CanRunScript As Boolean
            Get
                Return velvatix.UsrMan.Permission.isPermited("velvatix.BO.CMDInfo.RunScript")
            End Get
        End Property

        Public Property CmdContext As String

        Public Property CmdGroup As Object

        Public Property CmdId As Object

        Public Property CmdSequence As Object

        Public Property CmdText As Object

        Public Property DbConnection As Object

        Public Property Descriptn As Object

        ''' <summary>The stored command a part (a dashboard, by its id as context) runs by that URL text; Nothing when the
        ''' URL is not one of its stored commands (its run is then logged as a plain transfer).</summary>
        Public Shared Function GetDashboardCMDInfo(pContext As String, pUrlCommand As String) As CMDInfo
            Return CMDInfoList.GetCMDInfoListByObjType(pContext).FirstOrDefault(Function(c) String.Equals(Convert.ToString(c.CmdText), pUrlCommand, StringComparison.OrdinalIgnoreCase))
        End Function

        ''' <summary>The command a SQL script runs under: the stored command of that id, else one of that id on the default connection.</summary>
        Public Shared Function GetSQLCMDInfo(pCmdId As String) As CMDInfo
            Return If(CMDInfoList.GetCMDInfoByID(pCmdId), New CMDInfo With {.CmdId = pCmdId, .CmdText = pCmdId, .DbConnection = String.Empty})
        End Function

        Public Property GetTemplateName As String

        Public Property IconName As Object

        ''' <summary>The command is suspended (Status 2).</summary>
        Public ReadOnly Property IsSuspended As Boolean
            Get
                Return Convert.ToString(Status) = "2"
            End Get
        End Property

        ''' <summary>Writes a line of what the command did (a SQL line, an error, the imported data) to the activity log (ALOG).</summary>
        Public Sub Log(pText As String)
            ALOG.Log(String.Format("CMD {0}", CmdId), Convert.ToString(CmdContext), pText, MyCommand())
        End Sub

        ''' <summary>The command to run: the shortcut of CmdText (before "?"), e.g. "Update", "Mail" or a part's shortcut.</summary>
        Public Function MyCommand() As String
            Dim t = Convert.ToString(CmdText)
            Return If(t.Contains("?"), t.Substring(0, t.IndexOf("?"c)), t).Trim()
        End Function

        Public Property NameRange As String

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

        ''' <summary>
        ''' The mail section of the command: when its arguments (CmdText's, then the given ones) name a mail command
        ''' ("mail=&lt;McdCode&gt;"), that mail goes to its "receipient" with the data as a table (Mail.MCDInfo.Run); else
        ''' nothing is sent. Returns what was sent, or an empty text.
        ''' </summary>
        Public Function SendMail_DataTable(pParams As Dictionary(Of String, String), pData As DataTable) As String
            Dim _args = ParseAndMergeParams(pParams)
            Dim _mcd As String = Nothing
            If Not _args.TryGetValue("mail", _mcd) OrElse String.IsNullOrWhiteSpace(_mcd) Then Return String.Empty
            Return Mail.MCDInfoList.GetMCDInfo(_mcd).Run(_args, pData)
        End Function

        ''' <summary>As SendMail_DataTable, for one object (a table, or a record written as one row) or none.</summary>
        Public Function SendMail(pParams As Dictionary(Of String, String), pData As Object) As String
            Dim _dt = TryCast(pData, DataTable)
            If _dt Is Nothing AndAlso pData IsNot Nothing Then _dt = List2Table.CreateTable({pData}, pData.GetType().Name)
            Return SendMail_DataTable(pParams, _dt)
        End Function

        ''' <summary>As SendMail_DataTable, for the rows of a sheet (its selected objects).</summary>
        Public Function SendMail_List(pParams As Dictionary(Of String, String), pSources As List(Of Object)) As String
            Return SendMail_DataTable(pParams, List2Table.CreateTable(pSources, velvatix.Helper.spcExtensions.Leaf(Convert.ToString(CmdContext))))
        End Function

        Public Property Status As Object

        Public Property Template As String

        ''' <summary>The command's id: a command picked from a list gives its id back (ValueSelector.SelectID).</summary>
        Public Overrides Function ToString() As String
            Return Convert.ToString(CmdId)
        End Function
    End Class

End Namespace
