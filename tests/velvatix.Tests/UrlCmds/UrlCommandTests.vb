Imports System.IO
Imports velvatix.BO
Imports velvatix.Helper
Imports velvatix.UI

''' <summary>The URL commands a part runs itself (UCBase.RunURLCommand) and the UCSheet commands that reach them, on the data store.</summary>
<Collection("store")>
Public Class UrlCommandTests
    Implements IDisposable
    ''' <summary>
    ''' Each test class instance gets its own temporary data folder, so no test sees tables that
    ''' another test stored, and Dispose deletes the folder afterwards.
    ''' </summary>
    Private ReadOnly _folder As String = Path.Combine(Path.GetTempPath(), "vtest_" & Guid.NewGuid().ToString("N"))
    Private ReadOnly _form As New Form
    Private ReadOnly _host As New FormsHost
    Private ReadOnly _part As TestSheet

    ''' <summary>
    ''' Builds the setup every test relies on: the saved employees, and a CMD table whose single
    ''' command C1 runs an insertupdate into CONTACT keyed by EmplCode with Source=EMP. It then
    ''' makes the part that the commands run on, wires it to the host that collects alerts, and
    ''' shows it.
    ''' </summary>
    Public Sub New()
        ' This must come before any Save, because every later load and save of the data store goes
        ' to this folder.
        StoreSettings.DataFolder = _folder
        TestSheet.SaveEmployees()
        Dim c As New DataTable("CMD")
        For Each n In {"CmdId", "CmdContext", "ButtonName", "CmdText", "CmdSequence", "Status", "Template", "NameRange"}
            c.Columns.Add(n)
        Next
        ' a template command: its template (none on file) lays the selected rows on a sheet, read back by name range
        c.Rows.Add("C1", "Dashboard", "Copy", "insertupdate?table=CONTACT&key=EmplCode&Source=EMP", "1", "0", "copy", "EMPInfo")
        DataStore.Save(c)
        _part = New TestSheet(New velvatixCmdArgs("EMPQ"))
        _part.WireUpTo(_host)
        ' DoEvents lets the newly shown form handle its pending messages before a test starts
        ' calling the part.
        _form.Controls.Add(_part) : _form.Show() : Application.DoEvents()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        _form.Dispose()
        If Directory.Exists(_folder) Then Directory.Delete(_folder, True)
    End Sub

    ''' <summary>
    ''' Parses the link into arguments and passes pData as their _bo, the table of rows or script
    ''' lines the command works on, then lets the part run the command itself.
    ''' </summary>
    Private Sub Run(pLink As String, Optional pData As Object = Nothing)
        Dim a = velvatixCmdArgs.NewArgsFromURLLink(pLink)
        a._bo = pData
        _part.RunURLCommand(a)
    End Sub

    ''' <summary>
    ''' Joins every alert the host has collected with "|", so one Contains check can find text from
    ''' any of the alerts.
    ''' </summary>
    Private Function Texts() As String
        Return String.Join("|", _host.Alerts.Select(Function(a) a._AlertText))
    End Function

    <Fact>
    Public Sub Setting_SavesItsArguments_TheLedgerModeFollows()
        Run("phoebus://setting?LD.RoughMode=1")
        Assert.Equal(1, BO.LA.LDInfo.GetLDInfo().RoughMode)
    End Sub

    <Fact>
    Public Sub InsertUpdate_UpdatesTheRowOfTheKey_DeleteRemovesIt()
        Run("insertupdate?table=CONTACT&key=EmplCode&EmplCode=E1&Phone=1")
        ' The second call has the same EmplCode, so it replaces Phone in that row instead of
        ' adding a row, which leaves a single row holding "2".
        Run("insertupdate?table=CONTACT&key=EmplCode&EmplCode=E1&Phone=2")
        Dim t = DataStore.Load("CONTACT")
        Assert.Equal("2", t.Rows.Cast(Of DataRow)().Single()("Phone"))
        Run("delete?table=CONTACT&EmplCode=E1&refresh=N")
        Assert.Equal(0, DataStore.Load("CONTACT").Rows.Count)
    End Sub

    <Fact>
    Public Sub InsertUpdate_WithoutKeyValue_WritesNothingAndSaysWhy()
        ' The link gives the key column but no EmplCode value, so the command writes no
        ' CONTACT.xml, and the alert names the missing key.
        Run("insertupdate?table=CONTACT&key=EmplCode&Phone=1")
        Assert.Contains("Key EmplCode", Texts())
        Assert.False(File.Exists(Path.Combine(_folder, "CONTACT.xml")))
    End Sub

    <Fact>
    Public Sub SqlScript_RunsItsLinesOnTheDataStore()
        Dim script As New DataTable
        script.Columns.Add("Descriptn") : script.Columns.Add("Sql")
        script.Rows.Add("rename", "UPDATE EMP SET FirstName = 'Anne' WHERE EmplCode = 'E1'")
        script.Rows.Add("bad", "SELECT * FROM EMP")
        ' Each script row is named by its Descriptn in the alert. The UPDATE changes one row and
        ' that change is kept, while the SELECT row is reported as failed.
        Run("SQL", script)
        Assert.Equal("Anne", DataStore.Load("EMP").Select("EmplCode = 'E1'")(0)("FirstName"))
        Assert.Contains("rename. Affected 1 records", Texts())
        Assert.Contains("Execute 'bad' failed", Texts())
    End Sub

    <Fact>
    Public Sub Sms_WritesTheFilledMessageToTheOutbox()
        Dim t As New DataTable("SMD")
        t.Columns.Add("SmdCode") : t.Columns.Add("Descriptn") : t.Columns.Add("MsgText")
        t.Rows.Add("S1", "Reminder", "Hello {name}")
        DataStore.Save(t)
        ' The bare argument S1 picks the message, and the name argument fills {name}, so the
        ' outbox holds exactly one file, addressed to 0900.
        Run("sms?S1&phone=0900&name=Anna")
        Dim f = Directory.GetFiles(BO.SMS.SMDInfo.OutboxFolder).Single()
        Assert.Contains("To: 0900", File.ReadAllText(f))
        Assert.Contains("Hello Anna", File.ReadAllText(f))
        Assert.Contains("1 message(s)", Texts())
    End Sub

    <Fact>
    Public Sub RunCmd_TemplateCommand_TransformsTheRows_ThenRunsItsCommandOnThem()
        Dim rows As New DataTable("EMPInfo")
        rows.Columns.Add("EmplCode") : rows.Columns.Add("FirstName")
        rows.Rows.Add("E2", "Ben")
        ' The rows table is named EMPInfo, the NameRange of command C1, and C1's insertupdate
        ' writes row E2 into CONTACT with Source EMP taken from the command text.
        Run("RunCmd?id=C1", rows)
        Dim row = DataStore.Load("CONTACT").Rows.Cast(Of DataRow)().Single()
        Assert.Equal("E2", row("EmplCode"))
        Assert.Equal("EMP", row("Source"))
    End Sub
End Class
