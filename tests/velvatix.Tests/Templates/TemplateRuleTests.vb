Imports System.IO
Imports FlexCel.Core
Imports FlexCel.XlsAdapter
Imports velvatix.BO
Imports velvatix.BO.Forms
Imports velvatix.Helper
Imports velvatix.Helper.Context
Imports velvatix.UI

''' <summary>The rules template forms rest on: cell validation, table rows, the validation range, the form data's key.</summary>
<Collection("store")>
Public Class TemplateRuleTests
    Implements IDisposable
    ''' <summary>
    ''' Same static setup as TemplateFormTests, but no template is saved here; the one test that
    ''' opens a form saves its own.
    ''' </summary>
    Private ReadOnly _folder As String = Path.Combine(Path.GetTempPath(), "vtplr_" & Guid.NewGuid().ToString("N"))
    Private ReadOnly _host As New AppsHost

    Public Sub New()
        StoreSettings.DataFolder = _folder
        velvatixContext.CurrentUserCode = "ANNA"
        FileRepository.UserDataFolder = Path.Combine(_folder, "user")
        Csla.ApplicationContext.LocalContext("theStartForm") = _host
    End Sub

    <Fact> Public Sub Cells_check_their_list_and_bounds_and_parse_what_is_typed()
        Dim reader As New XlsInfoReader(TemplateBook.NewInvoice())
        Dim status = reader.ReadCellInfo("Status")
        Assert.Equal({"Draft", "Open", "Closed"}, status.Items.Cast(Of LOOKUPInfo)().Select(Function(i) i.Code))
        ' Lookup items match "open" to Open whatever the case; a value outside the list is
        ' refused.
        Assert.True(status.CheckCellValidation(Nothing, "open"))
        Assert.False(status.CheckCellValidation(Nothing, "Paid"))
        Dim discount = reader.ReadCellInfo("Discount")
        ' The bounds include 50 and an empty value passes, but 60 and text that is not a decimal
        ' fail.
        Assert.True(discount.CheckCellValidation(Nothing, "50"))
        Assert.True(discount.CheckCellValidation(Nothing, ""))
        Assert.False(discount.CheckCellValidation(Nothing, "60"))
        Assert.Equal("Discount must be 0 to 50", discount.GetCellErrorMessage)
        Assert.False(discount.CheckCellValidation(Nothing, "abc"))
        Dim customer = reader.ReadCellInfo("Customer")
        ' Parse turns numeric text into a number but keeps "007" as text so its leading zeros
        ' stay, and leaves a formula text as it is.
        Assert.Equal(12.5, customer.Parse("12.5"))
        Assert.Equal("007", customer.Parse("007"))
        Assert.Equal("=B6*2", customer.Parse("=B6*2"))
        customer.Value = "Acme"
        Assert.True(customer.IsDirty)
    End Sub

    <Fact> Public Sub Tables_read_headers_and_rows_and_an_added_row_grows_the_range_with_the_sample_formula()
        Dim xls = TemplateBook.NewInvoice()
        ' The pattern matches names starting with t_ or grid_, so tree_Accounts is left out and
        ' t_Lines is the single table.
        Dim lines = New XlsInfoReader(xls).GetTableInfos("^t_|^grid_").Single()
        Assert.Equal({"Item", "Qty", "Price", "Amount"}, lines.Columns.Select(Function(c) c.ColumnName))
        ' Only row 9 has data: the empty row 10 is not read as a row, and row index 0 maps to
        ' Excel row 9.
        Assert.Equal(1, CType(lines._data, DataTable).Rows.Count)
        Assert.Equal(9, lines.GetExcelRowIndex(0))
        Assert.Equal(9, lines.GetExcelSampleRowIndex())
        Assert.Equal("=B9*C9", lines.Columns(3).SampleCellInfo.Formula)
        ' a full range (its last row is the one added) grows too
        xls.InsertRows(9, 9)
        xls.InsertRows(11, 9)
        Dim grown = New XlsInfoReader(xls).GetTableInfos("^t_").Single()
        Assert.Equal(12, grown.BottomRow)
        Assert.Null(xls.GetCellValue(10, 1))
        Assert.Equal("=B12*C12", CType(xls.GetCellValue(12, 4), TFormula).Text)
        ' A range with no sample row reports −1.
        Assert.Equal(New TableRangeInfo().GetExcelSampleRowIndex(), -1)
    End Sub

    <Fact> Public Sub Validation_range_gives_errors_and_warnings()
        Dim xls = TemplateBook.NewInvoice()
        ' Only rules whose formula is false come back: with Customer empty and Total 3, that is
        ' the error row alone.
        Dim rules = xls.ReadValidationRange("Validation")
        Assert.Equal("Customer is required", rules.Single().GetMessage)
        Assert.Equal(Csla.Validation.RuleSeverity.Error, rules.Single().Severity)
        xls.SetCellValue(3, 2, "Acme")
        ' With B9 at 1000, D9 is 1000 × 1.5 = 1500, so B12<1000 fails and only the warning row
        ' remains.
        xls.SetCellValue(9, 2, 1000)
        Dim warn = xls.ReadValidationRange("Validation").Single()
        Assert.Equal(Csla.Validation.RuleSeverity.Warning, warn.Severity)
        ' An unknown range name gives an empty list, not an error.
        Assert.Empty(xls.ReadValidationRange("NoSuchRange"))
    End Sub

    <Fact> Public Sub A_refused_value_stays_out_of_the_workbook_and_a_deleted_row_leaves_it()
        TemplateBook.NewInvoice().Save(FlexcelRepository.GetTemplateName("Invoice"))
        Dim part = UCPartFactory.GetPart(New velvatixCmdArgs("FORMUC?Invoice"))
        part.WireUpTo(_host)
        _host.Controls.Add(part)
        _host.Show()
        Application.DoEvents()
        Dim form = AppsPartTests.AllControls(part).OfType(Of UI.Forms.XlsUserForm)().Single()
        Dim discount = form.GetMyEditors()("Discount")
        discount.Value = "60"
        ' 60 is outside 0 to 50, so a message box opens; Answering closes it. The editor and cell
        ' B6 then keep 0.
        Answering(Sub() form.SubmitValue(discount))
        Assert.Equal("0", form.GetMyEditors()("Discount").Value)
        Assert.Equal(0.0, CDbl(form.GetXLS().GetCellValue(6, 2)))
        Dim grid = CType(form.GetMyEditors()("t_Lines"), UI.Forms.velvatixGrid)
        grid.AddNewRow()
        grid.GridView1.SetRowCellValue(1, "Qty", "3")
        ' Row 0 (the Pen row) is focused and selected, so Delete removes it and the new row moves
        ' up into Excel row 9 with its Qty 3.
        grid.GridView1.FocusedRowHandle = 0
        grid.GridView1.SelectRow(0)
        Dim table = AppsPartTests.AllControls(grid).OfType(Of DataGridView)().First()
        ' OnKeyDown is protected and is called by reflection to send Delete to the inner grid.
        GetType(Control).GetMethod("OnKeyDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(table, {New KeyEventArgs(Keys.Delete)})
        Assert.Equal(1, grid.RowCount())
        Assert.Equal(3.0, CDbl(form.GetXLS().GetCellValue(9, 2)))
        Assert.True(form.IsDirty)
    End Sub

    <Fact> Public Sub Form_data_keeps_its_key_and_an_action_marks_only_stored_data()
        Dim first = PFD.NewPFD("Invoice")
        first.Save()
        ' Ids count up from 1 in save order, and saving the first record again keeps its Id and
        ' adds no record.
        Dim second = PFD.NewPFD("Invoice").Save()
        Assert.Equal({1, 2}, {first.Id, second.Id})
        first.Descriptn = "again"
        first.Save()
        Assert.Equal(2, PFD.GetPFDList("Invoice").Count)
        Assert.Equal("again", PFD.GetPFD(1).Descriptn)
        Dim post As New PFAInfo With {.ActionCode = "Post", .PbfCode = "Invoice"}
        ' Marking Id 9, which was never stored, returns False; a stored Id is marked and locked.
        Assert.False(post.MarkingPFD(9))
        Assert.True(post.MarkingPFD(2))
        Assert.True(PFD.GetPFD(2).IsLocked)
    End Sub

    ''' <summary>Answers the next message box (OK) while pAct runs.</summary>
    Private Shared Sub Answering(pAct As Action)
        ' The timer ticks on the UI thread while the message box's modal loop pumps messages. The
        ' tick closes the first modal form with OK and stops, so later dialogs stay open.
        Dim t As New Timer With {.Interval = 200}
        AddHandler t.Tick, Sub()
                               ' OpenForms is copied first because closing a form changes that
                               ' collection while it is being walked.
                               For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                   If f.Modal Then f.DialogResult = DialogResult.OK : t.Stop()
                               Next
                           End Sub
        t.Start()
        Try
            pAct()
        Finally
            ' The timer is disposed even if pAct throws, so it cannot answer dialogs in later
            ' tests.
            t.Dispose()
        End Try
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        _host.Dispose()
    End Sub
End Class
