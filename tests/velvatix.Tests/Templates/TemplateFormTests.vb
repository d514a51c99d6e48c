Imports System.IO
Imports FlexCel.Core
Imports FlexCel.XlsAdapter
Imports velvatix.BO
Imports velvatix.Helper
Imports velvatix.Helper.Context
Imports velvatix.UI

''' <summary>The template a new user makes: an invoice with cells, a list and a bounded validation, a table, a tree and rules.</summary>
Public Module TemplateBook
    ''' <summary>
    ''' Builds the invoice in memory: named cells B3, B5 and B6, and the line table t_Lines over
    ''' A8:D10 with header row 8, a sample row 9 and an empty row 10. It also adds Total in B12, the
    ''' rule range F1:H2 and the tree range J1:L4. TemplateFormTests saves it as the Invoice
    ''' template, and TemplateRuleTests reads it directly.
    ''' </summary>
    Public Function NewInvoice() As XlsFile
        Dim x As New XlsFile(True)
        ' Names always refer to sheet 1, with 1-based first and last row and column.
        Dim name = Sub(n As String, r As Integer, c As Integer, r2 As Integer, c2 As Integer) x.SetNamedRange(New TXlsNamedRange(n, 1, r, c, r2, c2))
        x.SetCellValue(3, 1, "Customer") : name("Customer", 3, 2, 3, 2)
        x.SetCellValue(5, 1, "Status") : x.SetCellValue(5, 2, "Draft") : name("Status", 5, 2, 5, 2)
        x.SetCellValue(6, 1, "Discount") : x.SetCellValue(6, 2, 0) : name("Discount", 6, 2, 6, 2)
        Dim ws As Object = CallByName(x, "XLWorkbook", CallType.Get).Worksheet(1)
        ' The list validation limits Status to Draft, Open and Closed; the readers turn these into
        ' lookup items.
        ws.Cell("B5").SetDataValidation().List("""Draft,Open,Closed""")
        Dim dv As Object = ws.Cell("B6").SetDataValidation()
        ' The decimal bound of 0 to 50 and its message are what the Discount editor checks when a
        ' value is submitted.
        dv.Decimal.Between(0, 50)
        dv.ErrorMessage = "Discount must be 0 to 50"
        ' Select's index is 0-based, so i + 1 gives the 1-based columns A to D.
        For Each h In {"Item", "Qty", "Price", "Amount"}.Select(Function(s, i) Tuple.Create(s, i + 1))
            x.SetCellValue(8, h.Item2, h.Item1)
        Next
        ' Row 9 is the sample row: its D9 = B9*C9 is the formula new rows copy, and Pen 2 × 1.5
        ' gives Amount 3.
        x.SetCellValue(9, 1, "Pen") : x.SetCellValue(9, 2, 2) : x.SetCellValue(9, 3, 1.5) : x.SetCellValue(9, 4, New TFormula("=B9*C9"))
        name("t_Lines", 8, 1, 10, 4)
        ' Total sums D9:D10 and takes off Discount as a percent; with Discount 0 it is 3.
        x.SetCellValue(12, 2, New TFormula("=SUM(D9:D10)*(1-B6/100)")) : name("Total", 12, 2, 12, 2)
        ' Each rule row holds a formula that must be true, its message and an optional severity.
        ' Row 1 has none and is read as an error, while row 2 says Warning.
        x.SetCellValue(1, 6, New TFormula("=B3<>""""")) : x.SetCellValue(1, 7, "Customer is required")
        x.SetCellValue(2, 6, New TFormula("=B12<1000")) : x.SetCellValue(2, 7, "Total is over 1000") : x.SetCellValue(2, 8, "Warning")
        name("Validation", 1, 6, 2, 8)
        ' The tree rows link by ParentID: Cash (2) hangs under Assets (1), whose ParentID is 0.
        x.SetCellValue(1, 10, "ID") : x.SetCellValue(1, 11, "ParentID") : x.SetCellValue(1, 12, "Name")
        x.SetCellValue(2, 10, 1) : x.SetCellValue(2, 11, 0) : x.SetCellValue(2, 12, "Assets")
        x.SetCellValue(3, 10, 2) : x.SetCellValue(3, 11, 1) : x.SetCellValue(3, 12, "Cash")
        name("tree_Accounts", 1, 10, 4, 12)
        ' Recalc fills the formula results before the file is saved or read, so Total already
        ' holds 3.
        x.Recalc()
        Return x
    End Function
End Module

''' <summary>Template forms as a user opens them: "FORMUC?&lt;template code&gt;" from the shell, in a fresh data folder.</summary>
<Collection("store")>
Public Class TemplateFormTests
    Implements IDisposable
    Private ReadOnly _folder As String = Path.Combine(Path.GetTempPath(), "vtpl_" & Guid.NewGuid().ToString("N"))
    Private ReadOnly _host As New AppsHost

    ''' <summary>
    ''' The data folder, current user and start form are shared static state. The "store" collection
    ''' keeps these tests from running in parallel and overwriting each other's folder.
    ''' </summary>
    Public Sub New()
        StoreSettings.DataFolder = _folder
        velvatixContext.CurrentUserCode = "ANNA"
        FileRepository.UserDataFolder = Path.Combine(_folder, "user")
        Csla.ApplicationContext.LocalContext("theStartForm") = _host
        ' The template is stored under the file name for code "Invoice", which "FORMUC?Invoice"
        ' opens without a PBF row.
        TemplateBook.NewInvoice().Save(FlexcelRepository.GetTemplateName("Invoice"))
    End Sub

    ''' <summary>
    ''' Shows the part in the host and pumps messages once, so the form's load work has run before
    ''' the caller looks at its editors.
    ''' </summary>
    Private Function Open(pCmd As String) As FORMUC
        Dim part = UCPartFactory.GetPart(New velvatixCmdArgs(pCmd))
        part.WireUpTo(_host)
        part.Dock = DockStyle.Fill
        _host.Size = New Size(900, 700)
        _host.Controls.Add(part)
        _host.Show()
        Application.DoEvents()
        Return CType(part, FORMUC)
    End Function

    ''' <summary>
    ''' First throws if no action has that caption.
    ''' </summary>
    Private Shared Sub Run(pPart As UCBase, pAction As String)
        pPart.MyActions().First(Function(a) a.Caption = pAction).Command.Execute(Nothing)
    End Sub

    Private Shared Function Find(Of T As Control)(pPart As Control) As List(Of T)
        Return AppsPartTests.AllControls(pPart).OfType(Of T)().ToList()
    End Function

    ''' <summary>
    ''' Joins the host's exception alerts with ";" and gives an empty text when there are none, as
    ''' the sheet test expects.
    ''' </summary>
    Private Function Errors() As String
        Return String.Join(";", _host.Alerts.Where(Function(a) TypeOf a.BO Is Exception).Select(Function(a) a.BO.ToString()))
    End Function

    <Fact> Public Sub Xls_form_edits_recalculate_add_a_row_save_reopen_output_and_act()
        Dim part = Open("FORMUC?Invoice")
        Dim form = Find(Of UI.Forms.XlsUserForm)(part).Single()
        Dim eds = form.GetMyEditors()
        Assert.True(eds.ContainsKey("Customer") AndAlso eds.ContainsKey("Status") AndAlso eds.ContainsKey("t_Lines") AndAlso eds.ContainsKey("tree_Accounts"))
        Assert.Equal("3", eds("Total").Value)
        ' a grid edit goes into the workbook, its formulas and the cells that use them are recalculated
        Dim grid = CType(eds("t_Lines"), UI.Forms.velvatixGrid)
        ' Qty 4 × Price 1.5 gives Amount 6, and Total follows from 3 to 6.
        grid.GridView1.SetRowCellValue(0, "Qty", "4")
        Assert.Equal(6.0, CDbl(grid.GridView1.GetRowCellValue(0, "Amount")))
        Assert.Equal("6", form.GetMyEditors()("Total").Value)
        ' a new row gets the sample row's formula
        grid.AddNewRow()
        ' The new row sits in Excel row 10, inside Total's SUM(D9:D10), so 2 × 5 = 10 lifts Total
        ' to 16.
        grid.GridView1.SetRowCellValue(1, "Qty", "2")
        grid.GridView1.SetRowCellValue(1, "Price", "5")
        Assert.Equal(10.0, CDbl(grid.GridView1.GetRowCellValue(1, "Amount")))
        Assert.Equal("16", form.GetMyEditors()("Total").Value)
        ' the rules of the validation range stop the save; with a customer it is stored
        Run(part, "Save")
        Assert.Contains("Customer is required", Errors())
        form.GetMyEditors()("Customer").Value = "Acme"
        ' SubmitValue writes the editor's value into the workbook; setting Value alone would leave
        ' B3 empty for the rule.
        form.SubmitValue(form.GetMyEditors()("Customer"))
        Run(part, "Save")
        ' The first stored form data gets Id 1.
        Dim data = PFD.GetPFD(1)
        Assert.Equal("Acme", data.Fields("Customer"))
        Assert.Equal("16", data.Fields("Total"))
        ' outputs
        Run(part, "Pdf")
        Run(part, "Excel")
        ' Pdf and Excel each raise an alert whose Id is the path of a written file.
        Assert.True(_host.Alerts.Where(Function(a) a.Id IsNot Nothing AndAlso File.Exists(a.Id)).Count >= 2, Errors())
        ' reopened, the form data shows its values; an action runs its command and locks the data
        Dim t = DataStore.Load("PFA")
        For Each c In {"PbfCode", "ActionCode", "Descriptn", "MyCommand", "MyArgs", "Confirmation"}
            t.Columns.Add(c)
        Next
        ' [Customer] in MyArgs is replaced by the form's Customer value when the action runs.
        t.Rows.Add("Invoice", "Post", "Post", "VOCA", "customer=[Customer]", "")
        DataStore.Save(t)
        _host.Controls.Clear()
        ' pfdataid=1 reopens the stored data instead of a new form from the template.
        Dim again = Open("FORMUC?pfdataid=1")
        Assert.Equal("Acme", Find(Of UI.Forms.XlsUserForm)(again).Single().GetMyEditors()("Customer").Value)
        ' The action sends its VOCA command and then locks the data, with Status set to its
        ' ActionCode.
        Run(again, "Post")
        Assert.Equal("VOCA", _host.Cmds.Last().ShortCut)
        Assert.Equal("Acme", _host.Cmds.Last().GetValueByKey("customer"))
        Assert.True(PFD.GetPFD(1).IsLocked)
        Assert.Equal("Post", PFD.GetPFD(1).Status)
        ' the open window holds the lock too: no second action, no save of an unlocked copy
        Assert.False(again.MyActions().Where(Function(a) a.Caption = "Save" OrElse a.Caption = "Post").Any(Function(a) a.Command.CanExecute(Nothing)))
        Assert.False(Find(Of UI.Forms.XlsUserForm)(again).Single().GetMyEditors()("Customer").Editable)
        _host.Controls.Clear()
        ' A fresh window on locked data opens read-only as well.
        Dim locked = Open("FORMUC?pfdataid=1")
        Assert.False(Find(Of UI.Forms.XlsUserForm)(locked).Single().GetMyEditors()("Customer").Editable)
    End Sub

    <Fact> Public Sub Worksheet_form_saves_its_sheet()
        Dim t = DataStore.Load("PBF")
        For Each c In {"PbfCode", "Descriptn", "ReportTemplate", "ValidationRange", "FormFormat"}
            t.Columns.Add(c)
        Next
        ' FormFormat "sheet" opens the Invoice template as a worksheet form instead of editors.
        t.Rows.Add("InvSheet", "Invoice sheet", "Invoice", "", "sheet")
        DataStore.Save(t)
        Dim part = Open("FORMUC?InvSheet")
        Dim form = Find(Of UI.Forms.WorkSheetUserForm)(part).Single()
        Dim sheet = Find(Of DevExpress.XtraSpreadsheet.SpreadsheetControl)(form).Single()
        ' Cells is 0-based, so (2, 1) is B3, the cell named Customer.
        sheet.Document.Worksheets(0).Cells(2, 1).SetValue("Bob")
        ' a link command of the sheet takes the form's variables as edited
        form.GetType().GetMethod("PrepareAndRunCommand", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(form, {"phoebus://VOCA?to=[Customer]", Nothing})
        Assert.Equal("Bob", _host.Cmds.Last().GetValueByKey("to"))
        Dim a = DataStore.Load("PFA")
        For Each c In {"PbfCode", "ActionCode", "Descriptn", "MyCommand", "MyArgs"}
            a.Columns.Add(c)
        Next
        a.Rows.Add("InvSheet", "Mail", "Mail", "VOCA", "to=[Customer]")
        DataStore.Save(a)
        Run(part, "Save")
        Assert.True(Errors() = "", Errors())
        Assert.Equal("Bob", PFD.GetPFD(1).Fields("Customer"))
        Run(part, "Mail")
        Assert.Equal("Bob", _host.Cmds.Last().GetValueByKey("to"))
        Assert.Equal("Mail", PFD.GetPFD(1).Status)
    End Sub

    ''' <summary>
    ''' "Nope" has neither a template file nor a PBF row, so the factory gives an ErrorForm in place
    ''' of the form.
    ''' </summary>
    <Fact> Public Sub A_form_that_cannot_be_built_shows_ErrorForm()
        Dim part = Open("FORMUC?Nope")
        Assert.Single(Find(Of UI.Forms.ErrorForm)(part))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        _host.Dispose()
    End Sub
End Class
