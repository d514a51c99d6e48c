Imports System.IO
Imports velvatix.BO
Imports velvatix.Helper
Imports velvatix.UI

''' <summary>UCSheet commands on the selected rows: a cmd_ button runs its CMDInfo (link filled from the row); Post saves the list.</summary>
<Collection("store")>
Public Class UCSheetTests
    Implements IDisposable
    ''' <summary>
    ''' This instance's own temp folder, form and recording host; Dispose deletes the folder.
    ''' </summary>
    Private ReadOnly _folder As String = Path.Combine(Path.GetTempPath(), "vtest_" & Guid.NewGuid().ToString("N"))
    Private ReadOnly _form As New Form
    Private ReadOnly _host As New FormsHost

    ''' <summary>
    ''' Before each test the store gets employees E1 and E2 and one CMD row for the employee info
    ''' type. That row's button is Account, and its text is a link whose [EmplCode] is filled from
    ''' the selected row.
    ''' </summary>
    Public Sub New()
        StoreSettings.DataFolder = _folder
        TestSheet.SaveEmployees()
        Dim c As New DataTable("CMD")
        For Each n In {"CmdId", "CmdContext", "ButtonName", "CmdText", "CmdSequence", "Status"}
            c.Columns.Add(n)
        Next
        c.Rows.Add("C1", GetType(BO.HR.EMPInfo).FullName, "Account", "velvatix.bo.LA.NA?id=[EmplCode]", "1", "0")
        DataStore.Save(c)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        _form.Dispose()
        If Directory.Exists(_folder) Then Directory.Delete(_folder, True)
    End Sub

    ''' <summary>
    ''' The sheet is wired before it is added and shown, so anything it sends while loading already
    ''' reaches _host.
    ''' </summary>
    Private Function Open() As TestSheet
        Dim part As New TestSheet(New velvatixCmdArgs("EMPQ"))
        part.WireUpTo(_host)
        _form.Controls.Add(part) : _form.Show() : Application.DoEvents()
        Return part
    End Function

    <Fact>
    Public Sub CmdButton_RunsItsCommandOnTheSelectedRow()
        Dim part = Open()
        Dim view = CType(part.Controls.Find("GridControl1", True).OfType(Of DevExpress.XtraGrid.GridControl)().Single().MainView, DevExpress.XtraGrid.Views.Grid.GridView)
        ' Selecting row 1 must give E2. The action "cmd_" plus the ButtonName picks the CMD row,
        ' and its link must reach the host with shortcut velvatix.bo.LA.NA and id=E2.
        view.SelectRow(1)
        part.LaunchAction("cmd_Account")
        Dim sent = _host.Commands.Single()
        Assert.Equal("velvatix.bo.LA.NA", sent.ShortCut)
        Assert.Equal("E2", sent.GetValueByKey("id"))
    End Sub

    <Fact>
    Public Sub Post_SavesTheList()
        Dim part = Open()
        ' Post saves the list. The table must still hold two rows, and an alert must mention the
        ' count 2.
        part.LaunchAction("Post")
        Assert.Equal(2, DataStore.Load("EMP").Rows.Count)
        Assert.Contains(_host.Alerts, Function(a) a._AlertText.Contains("2"))
    End Sub

    <Fact>
    Public Sub LayoutReset_ForgetsTheSavedLayout()
        Dim part = Open()
        ' SaveLayout stores the layout under the list's IsolatedFileName. cmnResetLayout must
        ' remove it, so GetLayout then returns nothing.
        part.SaveLayout()
        Dim code = BO.HR.EMPInfoList.GetEMPInfoList().IsolatedFileName ' a sheet keeps its layout under its list's file name
        Dim repo As New LayoutRepository
        Assert.NotEmpty(repo.GetLayout(code))
        part.LaunchAction("cmnResetLayout")
        Assert.Empty(repo.GetLayout(code))
    End Sub
End Class
