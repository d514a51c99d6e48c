Imports System.IO
Imports FlexCel.Core
Imports FlexCel.XlsAdapter
Imports velvatix.BO
Imports velvatix.BO.Gadget
Imports velvatix.BO.SQLBuilder
Imports velvatix.Helper
Imports velvatix.Helper.Context
Imports velvatix.UI
Imports velvatix.UI.Dashboard

''' <summary>A dashboard on a report template: its ranges filled from a query, its parameters, its outputs.</summary>
<Collection("store")>
Public Class DashOutputTests
    Implements IDisposable

    Private ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "vdout_" & Guid.NewGuid().ToString("N"))

    ''' <summary>
    ''' xUnit builds a new instance for each test, so each test gets its own empty folder and this
    ''' constructor runs again. The data store, the user files and the current user ANNA and entity
    ''' BE1 are static settings. The "store" collection keeps these tests from running in parallel
    ''' with other classes that set them.
    ''' </summary>
    Public Sub New()
        StoreSettings.DataFolder = Folder
        FileRepository.UserDataFolder = Path.Combine(Folder, "user")
        velvatixContext.CurrentUserCode = "ANNA"
        velvatixContext.CurrentBECode = "BE1"
    End Sub

    ''' <summary>
    ''' Receives the parts opened through Open. The output tests read the alerts and commands it
    ''' records.
    ''' </summary>
    Private ReadOnly Shell As New FormsHost

    ''' <summary>
    ''' The cast fails if the link opens a part other than a dashboard.
    ''' </summary>
    Private Function Open(pCmd As String) As DDBUC
        Return CType(FormsHost.ShowPart(pCmd, Shell), DDBUC)
    End Function

    ''' <summary>
    ''' Data SALES, query SALES (Region=[P1]), template SALESREP (title with &lt;#P1&gt;, band __SALES__ under a header,
    ''' range SalesTable over both) and dashboard 0001 with a grid gadget on SalesTable that watches P1.
    ''' </summary>
    Private Function SalesReport(Optional pLink As String = "phoebus://DDB?id=0001") As DDBUC
        ' Three sales rows. With P1 = EAST the filter keeps amounts 10 and 30, and with WEST it
        ' keeps only 20.
        Dim t As New DataTable("SALES")
        t.Columns.Add("Region") : t.Columns.Add("Amount")
        t.Rows.Add("EAST", "10") : t.Rows.Add("WEST", "20") : t.Rows.Add("EAST", "30")
        DataStore.Save(t)
        ' The query row binds the Region filter to the dashboard variable P1, written in brackets.
        Dim q As New DataTable("QD")
        q.Columns.Add("QdId") : q.Columns.Add("Source") : q.Columns.Add("Filters")
        q.Rows.Add("SALES", "SALES", "Region=[P1]")
        DataStore.Save(q)
        ' Row 1 is the title, row 3 the header and row 4 the band. Its tags take one row per SALES
        ' record when the report runs.
        Dim x As New XlsFile(True)
        x.SetCellValue(1, 1, "Sales of <#P1>")
        x.SetCellValue(3, 1, "Region") : x.SetCellValue(3, 2, "Amount")
        x.SetCellValue(4, 1, "<#SALES.Region>") : x.SetCellValue(4, 2, "<#SALES.Amount>")
        x.SetNamedRange(New TXlsNamedRange("__SALES__", 1, 4, 1, 4, 2))
        x.SetNamedRange(New TXlsNamedRange("SalesTable", 1, 3, 1, 4, 2))
        x.Save(FlexcelRepository.GetTemplateName("SALESREP"))
        ' P1 starts as EAST, so the first fill shows EAST10,EAST30.
        Dim d = DDB.BlankDDB()
        d.DdbPage = "0001" : d.Description = "Sales" : d.P1 = "EAST"
        ' The gadget definition goes to the GA4 repository under G1. Its P1 element is what makes
        ' the gadget watch P1.
        Call New RFMSCRepository("GA4").SaveToRepositoryWithLookup("G1", New XElement("Gadget", New XElement("ExcelTemplate", "SALESREP"),
            New XElement("DisplayRange", "SalesTable"), New XElement("P1", True)).ToString(), False, "ANNA")
        ' The "item" prefix plus the gadget id ties the layout item to the stored gadget.
        d._gadgets("itemG1") = New ChildGadget With {.GadgetId = "G1", .GadgetType = GetType(GridGadget).ToString}
        d.Save()
        ' The link passed in decides the page and can set variables before the gadgets load.
        Return Open(pLink)
    End Function

    ''' <summary>The control of that type on a window the dashboard's form owns (its flyouts).</summary>
    Private Shared Function Popup(Of T As Control)(pDashboard As DDBUC) As T
        ' Flyouts are separate forms owned by the dashboard's form. Nothing is returned when none
        ' of them holds a control of type T yet.
        Return Application.OpenForms.Cast(Of Form)().Where(Function(f) f.Owner Is pDashboard.FindForm()).Select(Function(f) FormsHost.Find(Of T)(f)).FirstOrDefault(Function(x) x IsNot Nothing)
    End Function

    Private Shared Function Rows(pDashboard As DDBUC) As String
        ' Single throws unless the dashboard has exactly one grid gadget.
        Dim dt = CType(FormsHost.Find(Of DevExpress.XtraGrid.GridControl)(pDashboard.MyGadgets().OfType(Of GridGadget)().Single()).DataSource, DataTable)
        ' Joins the first two columns of each row, so the EAST records read "EAST10,EAST30".
        Return String.Join(",", dt.Rows.Cast(Of DataRow)().Select(Function(r) r(0) & r(1)))
    End Function

    <Fact>
    Public Sub Template_range_is_filled_from_the_query_with_the_dashboard_variables()
        Dim d = SalesReport()
        Assert.Equal("EAST10,EAST30", Rows(d))
        ' The cached workbook for SALESREP has its title tag replaced by the current value of P1.
        Assert.Equal("Sales of EAST", Convert.ToString(d.GetCachedXLS()("SALESREP").GetCellValue(1, 1, 1)))
        ' Changing P1 refreshes the watching grid, so only the WEST record remains.
        d.RunURLCommand("P1", "WEST")
        Assert.Equal("WEST20", Rows(d))
    End Sub

    <Fact>
    Public Sub A_link_with_other_L_variables_opens_the_dashboard()
        ' L1 keeps its pipe unchanged. P1 from the link wins over the stored EAST, so the grid
        ' shows WEST20.
        Dim d = SalesReport("phoebus://DDB?id=0001&L2=x&L1=A|B&P1=WEST")
        Assert.Equal("A|B", d.MyDDB.L1)
        Assert.Equal("WEST20", Rows(d))
    End Sub

    <Fact>
    Public Sub Parameters_changed_in_the_settings_panel_refresh_the_watching_gadgets()
        Dim d = SalesReport()
        d.LaunchAction("Parameters")
        Dim s = Popup(Of DDBSettings)(d)
        ' The variable is changed in the model directly; only closing the panel makes the watching
        ' gadgets refresh.
        d.MyDDB.P1 = "WEST"
        CType(s.Controls.Find("btnClose", True).Single(), DevExpress.XtraEditors.SimpleButton).PerformClick()
        ' Lets the messages posted by the click run before the grid is read.
        Application.DoEvents()
        Assert.Equal("WEST20", Rows(d))
    End Sub

    <Fact>
    Public Sub Gadget_parameters_open_from_the_settings_panel()
        Dim d = SalesReport()
        d.LaunchAction("Parameters")
        Dim s = Popup(Of DDBSettings)(d)
        ' The gadgets button opens a second flyout, also owned by the dashboard's form, so Popup
        ' can find it.
        CType(s.Controls.Find("btnGadgets", True).Single(), DevExpress.XtraEditors.SimpleButton).PerformClick()
        Application.DoEvents()
        Dim p = Popup(Of GadgetParameters)(d)
        Assert.True(p IsNot Nothing AndAlso p.Visible)
        ' the panel, as wide as the screen is asked, stays within the dashboard with its close button
        Assert.True(d.RectangleToScreen(d.ClientRectangle).Contains(p.FindForm().Bounds))
    End Sub

    <Fact>
    Public Sub A_gadget_added_in_the_customization_form_is_saved_and_copied()
        ' Only the seeded data, template and page 0001 are needed, so the dashboard control is
        ' disposed at once.
        SalesReport().Dispose()
        ' Page 0002 does not exist, so it opens blank.
        Dim d = Open("phoebus://DDB?id=0002")
        Dim item As New GridGadgetLayoutItem With {.Name = "itemNew"}
        ' Initializing the item and then creating its control through the DevExpress interface
        ' builds the item as the customization form would.
        CType(item, DevExpress.XtraLayout.IFixedLayoutControlItem).OnInitialize()
        item.Control = CType(item, DevExpress.XtraLayout.IFixedLayoutControlItem).OnCreateControl()
        FormsHost.Find(Of DevExpress.XtraLayout.LayoutControl)(d).Root.AddItem(item)
        item.Template = "SALESREP"
        item.DisplayRange = "SalesTable"
        ' Saving the layout stores the new gadget. Without it neither the copy nor page 0003 would
        ' have a grid.
        d.SaveLayout()
        ' Copy only acts in design mode. The static flag is reset in Finally so later tests run
        ' outside design mode.
        velvatixContext.DesignMode = True
        Try
            Open("phoebus://DDB?id=0002").LaunchAction("Copy")
        Finally
            velvatixContext.DesignMode = False
        End Try
        ' The new grid watches no variable, so the copy shows all three records unfiltered.
        Assert.Equal("EAST10,WEST20,EAST30", Rows(Open("phoebus://DDB?id=0003")))
    End Sub

    <Fact>
    Public Sub A_new_user_shows_the_shipped_query_through_the_template_made_for_it()
        ' Nothing is seeded here, so the EMP query and its rows must come from what the store
        ' provides for a new user.
        Dim d = Open("phoebus://DDB?id=0001")
        Dim item As New GridGadgetLayoutItem With {.Name = "itemNew"}
        CType(item, DevExpress.XtraLayout.IFixedLayoutControlItem).OnInitialize()
        item.Control = CType(item, DevExpress.XtraLayout.IFixedLayoutControlItem).OnCreateControl()
        FormsHost.Find(Of DevExpress.XtraLayout.LayoutControl)(d).Root.AddItem(item)
        item.Template = "EMP"
        ' the display range drop-down makes the template of a query that has none
        FlexcelRepository.CreateTemplateIfNotExists("EMP")
        item.DisplayRange = "EMP"
        ' the workbook built before the template file was made is dropped by Refresh
        d.LaunchAction("Refresh")
        Dim dt = CType(FormsHost.Find(Of DevExpress.XtraGrid.GridControl)(d.MyGadgets().OfType(Of GridGadget)().Single()).DataSource, DataTable)
        ' The columns must come out in this order: code, first name, last name, nationality.
        Assert.Equal({"EmplCode", "FirstName", "LastName", "Nationality"}, dt.Columns.Cast(Of DataColumn)().Select(Function(c) c.ColumnName).ToArray())
        Assert.Contains(dt.Rows.Cast(Of DataRow)(), Function(r) CStr(r("FirstName")) = "Anna")
    End Sub

    <Fact>
    Public Sub Excel_Pdf_and_Template_give_one_file_per_template()
        Dim d = SalesReport()
        d.LaunchAction("Excel")
        d.LaunchAction("Pdf")
        d.LaunchAction("Template")
        ' Each output action raises one alert whose default parameter is the file path, in the
        ' order Excel, Pdf, Template.
        Dim files = Shell.Alerts.Select(Function(a) a.GetDefaultParameter()).ToList()
        Assert.Equal(3, files.Count)
        Assert.EndsWith(".xlsx", files(0))
        ' Sheet 1, row 4, column 1 is the first band row, filled with EAST because P1 is EAST.
        Assert.Equal("EAST", Convert.ToString(New XlsFile(files(0)).GetCellValue(1, 4, 1)))
        Assert.StartsWith("%PDF", File.ReadAllText(files(1)))
        Assert.Equal(FlexcelRepository.GetReportFolder(), Path.GetDirectoryName(files(1)))
        ' The Template action gives back the template file itself, not a filled copy.
        Assert.Equal(FlexcelRepository.GetTemplateName("SALESREP"), files(2))
    End Sub

    <Fact>
    Public Sub Preview_opens_the_pdf_of_the_template()
        Dim d = SalesReport()
        d.LaunchAction("Preview")
        ' Single fails unless exactly one command was sent. Its default parameter is the path of
        ' the generated pdf.
        Dim sent = Shell.Commands.Single()
        Assert.Equal("PDFViewUC", sent.ShortCut)
        Assert.True(File.Exists(sent.GetDefaultParameter()))
    End Sub

    ' ---- the rules under the outputs

    <Fact>
    Public Sub A_band_without_records_empties_its_tags_and_a_band_with_records_grows_its_range()
        SalesReport().Dispose()
        Dim x As XlsFile = Nothing
        ' No tables and P1 = NORTH: the band has no records, so its tags are cleared and cell A4
        ' ends up empty.
        FlexelReporter.CreateReportInMemory(x, New List(Of DataTable), "SALESREP", New Dictionary(Of String, String) From {{"P1", "NORTH"}})
        Assert.Null(x.GetCellValue(1, 4, 1))
        Dim all As XlsFile = Nothing
        ' The whole SALES query with no variables gives three records. The one-row band grows to
        ' rows 4 to 6 and SalesTable grows with it.
        FlexelReporter.CreateReportInMemory(all, QD.GetQD("SALES"), "SALESREP", Nothing)
        Dim r = Enumerable.Range(1, all.NamedRangeCount).Select(Function(i) all.GetNamedRange(i)).Single(Function(n) n.Name = "SalesTable")
        ' Header row 3 plus three record rows gives a bottom row of 6.
        Assert.Equal(3 + 3, r.Bottom)
    End Sub

    <Fact>
    Public Sub Query_links_and_formulas_of_the_program_become_hyperlinks()
        Dim x As New XlsFile(True)
        ' "text|link" is the navigation tag form: the part before the pipe becomes the link text.
        x.SetCellValue(1, 1, "West|lanletec://P1?id=WEST")
        x.SetCellValue(1, 2, New TFormula("=PadLeft(""7"",3,""0"")"))
        FlexelReporter.ConvertNavigationTag2Hyperlink(x)
        ' The formula is appended to the given base link, URL-encoded, so "=" appears as %3D.
        FlexelReporter.ConvertXLBFormular2Hyperlink(x, "lanletec://ANALYSERUI")
        Dim htm = New Xls2Htm(x, "T").BuildHtmlForm("")
        Assert.Contains("<a href=""lanletec://P1?id=WEST"">West</a>", htm)
        Assert.Contains("<a href=""lanletec://ANALYSERUI?formula=%3DPadLeft", htm)
    End Sub

    <Fact>
    Public Sub A_saved_user_query_keeps_only_fixed_and_forced_filters_of_the_current_one()
        Dim q As New QD With {.QdId = "SALES", .Source = "SALES"}
        ' The "!" prefix marks the filter that must survive; "Amount=10" is an ordinary filter.
        q.AddFilter("!Region=EAST")
        q.AddFilter("Amount=10")
        ' The query is saved compressed under ANNA_1, the id Load_Query reads back.
        Call New RFMSCRepository().SaveToRepository("ANNA_1", Compressor.Compress(q.ToXElement("", "").ToString), False)
        Dim saved = QDFactory.Load_Query("ANNA_1")
        Assert.Equal({"!Region=EAST", "Amount=10"}, saved.Filters.Select(Function(f) f.ToString()).ToArray())
        ' Only the "!" filter remains; the plain Amount filter is dropped.
        saved.RemoveNoncriticalFilters()
        Assert.Equal({"!Region=EAST"}, saved.Filters.Select(Function(f) f.ToString()).ToArray())
    End Sub

    <Fact>
    Public Sub A_query_and_its_table_written_by_hand_as_plain_rows_are_read()
        ' The folder must exist before the hand-written files go into it.
        Directory.CreateDirectory(Folder)
        File.WriteAllText(Path.Combine(Folder, "QD.xml"), "<QDs><QD><QdId>S</QdId><Source>SALES</Source><Filters>Region=[P1]</Filters></QD></QDs>")
        File.WriteAllText(Path.Combine(Folder, "SALES.xml"), "<S><SALES><Region>EAST</Region><Amount>10</Amount></SALES><SALES><Region>WEST</Region><Amount>20</Amount></SALES></S>")
        Dim q = QD.GetQD("S")
        ' Replaces [P1] with WEST, so the extract keeps the single row with amount 20.
        q.DecorateFilters(New Dictionary(Of String, String) From {{"P1", "WEST"}})
        Assert.Equal("20", q.Extract("", "").Rows.Cast(Of DataRow)().Single()("Amount"))
    End Sub

    <Fact>
    Public Sub Word_report_fills_the_variables_and_lists_the_rows()
        SalesReport().Dispose()
        ' The rtf template sits next to the Excel template, under the same name.
        File.WriteAllText(Path.Combine(FlexcelRepository.GetTemplateFolder(), "SALESREP.rtf"), "{\rtf1 Region <#P1>\par <#SALES>}")
        Dim fn = RtfReporter.CreateReport(QD.GetQD("SALES"), "SALESREP", New Dictionary(Of String, String) From {{"P1", "EAST"}})
        Dim rtf = File.ReadAllText(fn)
        Assert.Equal(RtfRepository.GetReportFileName("SALESREP"), fn)
        ' The table tag writes a bold header row, then one tab-separated line per record. With P1
        ' = EAST that gives 10 and 30.
        Assert.Contains("Region EAST\par \b Region\tab Amount\b0\par EAST\tab 10\par EAST\tab 30\par }", rtf)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The static user folder is cleared so it does not point into a deleted folder.
        FileRepository.UserDataFolder = Nothing
        Try
            ' An IOException, such as a file still held by an open control, is ignored so cleanup
            ' cannot fail the test.
            Directory.Delete(Folder, True)
        Catch ex As IOException
        End Try
    End Sub
End Class
