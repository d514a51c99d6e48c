Imports System.IO
Imports velvatix.BO
Imports velvatix.Helper
Imports velvatix.Helper.Context
Imports velvatix.UI

''' <summary>BOEditUC on a nominal account (velvatix.bo.LA.NA): form from the object's fields, Create with presets, Save validates and stores.</summary>
<Collection("store")>
Public Class BOEditTests
    Implements IDisposable
    ''' <summary>
    ''' Each test gets a new instance and so a folder of its own under the temp path, and Dispose
    ''' deletes it. The store that StoreSettings.DataFolder points at therefore holds only what the
    ''' running test writes.
    ''' </summary>
    Private ReadOnly _folder As String = Path.Combine(Path.GetTempPath(), "vtest_" & Guid.NewGuid().ToString("N"))
    Private ReadOnly _form As New Form

    ''' <summary>
    ''' The store folder and the current user code are static settings, and they are set before any
    ''' part is built. The collection name "store" puts the test classes that share these settings
    ''' into one xUnit collection, so they run one after another and never in parallel.
    ''' </summary>
    Public Sub New()
        StoreSettings.DataFolder = _folder
        velvatixContext.CurrentUserCode = "ANNA"
    End Sub

    ''' <summary>
    ''' The form is disposed first, which also disposes the parts added to it. Then the folder is
    ''' deleted with everything the test stored.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        _form.Dispose()
        If Directory.Exists(_folder) Then Directory.Delete(_folder, True)
    End Sub

    ''' <summary>
    ''' The part is added to the shared form and the form is shown so the part's controls get
    ''' created. DoEvents lets queued window messages run before the test reads the editors.
    ''' </summary>
    Private Function Open(pArgs As velvatixCmdArgs) As BOEditUC
        Dim part As New BOEditUC(pArgs)
        _form.Controls.Add(part)
        _form.Show()
        Application.DoEvents()
        Return part
    End Function

    ''' <summary>
    ''' Searches depth first by control name through the whole tree under pRoot, and returns Nothing
    ''' if no control has that name. The match is converted to BaseEdit on return, so the name must
    ''' belong to an editor.
    ''' </summary>
    Private Shared Function Editor(pRoot As Control, pName As String) As DevExpress.XtraEditors.BaseEdit
        For Each c As Control In pRoot.Controls
            If c.Name = pName Then Return c
            Dim f = Editor(c, pName)
            If f IsNot Nothing Then Return f
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Collects the alerts and commands the parts send. The Save tests read Alerts to see whether
    ''' broken rules were reported.
    ''' </summary>
    Private ReadOnly _host As New FormsHost

    ''' <summary>
    ''' Each preset has the form "Field=Value", for example "Currency=EUR", which merges key
    ''' Currency with value EUR. Only the text between the first and second '=' becomes the value. A
    ''' preset with no '=' throws at index 1.
    ''' </summary>
    Private Function OpenNA(pId As String, ParamArray pPresets As String()) As BOEditUC
        Dim args As New velvatixCmdArgs("velvatix.bo.LA.NA", pId)
        For Each p In pPresets
            args.Merge(p.Split("="c)(0), p.Split("="c)(1))
        Next
        Dim part = Open(args)
        ' The part is wired after Open has shown it, so _host records only what the part sends
        ' from this point on.
        part.WireUpTo(_host)
        Return part
    End Function

    <Fact>
    Public Sub NewRecordId_Save_StoresAccount_AndShowsIt()
        ' Account 4000 is not stored yet, so the form opens a new record whose key editor already
        ' holds the id.
        Dim part = OpenNA("4000")
        Assert.Equal("4000", Editor(part, "bedAccntCode").EditValue)
        Assert.IsType(Of velvatix.UI.Forms.velvatixCheckBox)(Editor(part, "chkSuspended"))
        Editor(part, "bedDescriptn").EditValue = "Sales"
        Editor(part, "bedCurrency").EditValue = "EUR"
        ' The check box takes "Y"/"N" text through Value (see EditorRuleTests), and the stored
        ' column must then read "Y".
        CType(Editor(part, "chkSuspended"), velvatix.UI.Forms.velvatixCheckBox).Value = "Y"
        part.LaunchAction("Save")
        ' No alert means Save passed its rules. The single stored row must then carry all four
        ' values typed into the form.
        Assert.Empty(_host.Alerts)
        Dim r = DataStore.Load("NA").Rows(0)
        Assert.Equal({"4000", "Sales", "EUR", "Y"}, {r("AccntCode"), r("Descriptn"), r("Currency"), r("Suspended")})
        ' Clearing the form removes the first part. Opening the same id again must now load the
        ' stored record instead of starting a new one.
        _form.Controls.Clear()
        Dim again = OpenNA("4000")
        Assert.Equal("Sales", Editor(again, "bedDescriptn").EditValue)
    End Sub

    <Fact>
    Public Sub Actions_BeforeLoad_OfferSave_ForANewRecord()
        ' The part is built without a form, a host or a load. MyActions must still list Save
        ' first, and its command must be executable.
        Dim part As New BOEditUC(New velvatixCmdArgs("velvatix.bo.LA.NA", "4000"))
        Dim save = part.MyActions().First()
        Assert.Equal("Save", save.Caption)
        Assert.True(save.Command.CanExecute(Nothing))
    End Sub

    <Fact>
    Public Sub Create_StartsNewRecordWithPresets()
        ' A stored account is saved first so the part opens an existing record. Create must then
        ' blank the key but still apply the command's preset Currency=EUR.
        Dim a As New BO.LA.NA With {.AccntCode = "4000", .Descriptn = "Sales"}
        a.Save()
        Dim part = OpenNA("4000", "Currency=EUR")
        part.LaunchAction("Create")
        Assert.Equal("EUR", Editor(part, "bedCurrency").EditValue)
        Assert.Equal("", Editor(part, "bedAccntCode").EditValue)
        Dim form = part.Controls.OfType(Of velvatix.UI.Forms.BOUserForm)().Single()
        ' EnterEditor is called on each editor before its value is typed. This is the same call
        ' TypingAStoredKey_ShowsThatRecord uses to move from the key field to the next field.
        form.EnterEditor(CType(Editor(part, "bedAccntCode"), velvatix.UI.IpbsEditor))
        Editor(part, "bedAccntCode").EditValue = "4100"
        form.EnterEditor(CType(Editor(part, "bedDescriptn"), velvatix.UI.IpbsEditor))
        Editor(part, "bedDescriptn").EditValue = "Services"
        part.LaunchAction("Save")
        Assert.Empty(_host.Alerts)
        ' The table must now hold two rows: 4000, saved directly, and 4100 from the form. The new
        ' record keeps the preset currency.
        Assert.Equal(2, DataStore.Load("NA").Rows.Count)
        Assert.Equal("EUR", BO.LA.NA.GetNA("4100").Currency)
    End Sub

    <Fact>
    Public Sub NewRecordId_StartsWithTheCommandsPresets_AStoredOneKeepsItsValues()
        ' Account 4200 is not stored, so the preset EUR shows. A stored account (4000 with USD)
        ' opened with the same preset must keep USD.
        Dim part = OpenNA("4200", "Currency=EUR")
        Assert.Equal("EUR", Editor(part, "bedCurrency").EditValue)
        Call New BO.LA.NA With {.AccntCode = "4000", .Descriptn = "Sales", .Currency = "USD"}.Save()
        _form.Controls.Clear()
        Assert.Equal("USD", Editor(OpenNA("4000", "Currency=EUR"), "bedCurrency").EditValue)
    End Sub

    <Fact>
    Public Sub TypingAStoredKey_ShowsThatRecord()
        Dim a As New BO.LA.NA With {.AccntCode = "4000", .Descriptn = "Sales"}
        a.Save()
        ' The part opens on 4100, which is not stored. Typing the stored key 4000 and then
        ' entering the next editor must load record 4000 into the form.
        Dim part = OpenNA("4100")
        Dim form = part.Controls.OfType(Of velvatix.UI.Forms.BOUserForm)().Single()
        Dim key = CType(Editor(part, "bedAccntCode"), velvatix.UI.IpbsEditor)
        form.EnterEditor(key)
        key.Value = "4000"
        form.EnterEditor(CType(Editor(part, "bedDescriptn"), velvatix.UI.IpbsEditor))
        Assert.Equal("Sales", Editor(part, "bedDescriptn").EditValue)
    End Sub

    <Fact>
    Public Sub Save_FillsTheStoredColumnsByName()
        ' The NA table is created with Descriptn before AccntCode, the reverse of the key-first
        ' field order. Save must therefore match values to columns by name, not by position.
        Dim t As New DataTable("NA")
        t.Columns.Add("Descriptn") : t.Columns.Add("AccntCode")
        DataStore.Save(t)
        Call New BO.LA.NA With {.AccntCode = "4000", .Descriptn = "Sales"}.Save()
        Assert.Equal("Sales", BO.LA.NA.GetNA("4000").Descriptn)
    End Sub

    <Fact>
    Public Sub Save_WithBrokenRules_ShowsThem_AndStoresNothing()
        ' An empty Descriptn breaks a rule. Save must raise exactly one alert naming it and must
        ' write no row.
        Dim part = OpenNA("4000")
        part.LaunchAction("Save")
        Assert.Contains("Descriptn is required", _host.Alerts.Single()._AlertText)
        Assert.Equal(0, DataStore.Load("NA").Rows.Count)
        ' Once 4000 is stored, a second object with the same key is not savable.
        Dim dup As New BO.LA.NA With {.AccntCode = "4000", .Descriptn = "x"}
        dup.Save()
        Assert.False(New BO.LA.NA With {.AccntCode = "4000", .Descriptn = "y"}.IsSavable)
    End Sub
End Class
