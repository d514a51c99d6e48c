Imports System.IO
Imports velvatix.BO
Imports velvatix.BO.Gadget
Imports velvatix.Helper
Imports velvatix.Helper.Context
Imports velvatix.UI
Imports velvatix.UI.Dashboard

''' <summary>Dashboards as the shell opens them: the gallery (DDBL), a dashboard (DDB) with its gadgets and variables.</summary>
<Collection("store")>
Public Class DashTests
    Implements IDisposable

    ''' <summary>
    ''' Each test instance gets its own empty data folder.
    ''' </summary>
    Private ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "vdash_" & Guid.NewGuid().ToString("N"))

    ''' <summary>
    ''' Current user ANNA and entity BE1 are static. Pages and gadgets saved in these tests belong
    ''' to them.
    ''' </summary>
    Public Sub New()
        StoreSettings.DataFolder = Folder
        velvatixContext.CurrentUserCode = "ANNA"
        velvatixContext.CurrentBECode = "BE1"
    End Sub

    ''' <summary>
    ''' Returns the saved page so callers can change it and save it again.
    ''' </summary>
    Private Shared Function Page(pPage As String, pDescription As String, pGroup As String) As DDB
        Dim d = DDB.BlankDDB()
        d.DdbPage = pPage : d.Description = pDescription : d.Group = pGroup
        Return d.Save()
    End Function

    ''' <summary>Opens a part as the shell does (UCPartFactory) on a shown form.</summary>
    Private Shared Function Open(pCmd As String) As UCBase
        Return FormsHost.ShowPart(pCmd)
    End Function

    <Fact>
    Public Sub Gallery_lists_active_dashboards_by_group()
        Page("0001", "Sales", "Finance")
        Page("0002", "Stock", "Logistics")
        Dim locked = Page("0003", "Old", "Finance") : locked.Suspend = "S" : locked.Save()
        Dim g = Open("phoebus://DDBL?v45=1")
        Assert.IsType(Of DashboardGalleryUC)(g)
        Dim gal = g.Controls.OfType(Of velvatix.UI.Controls.velvatixGallery)().Single().GalleryControl1.Gallery
        ' Maps each group caption to its item captions, which are page numbers. ToDictionary
        ' throws if a group caption repeats.
        Dim shown = gal.Groups.Cast(Of DevExpress.XtraBars.Ribbon.GalleryItemGroup)().ToDictionary(Function(x) x.Caption, Function(x) String.Join(",", x.Items.Cast(Of DevExpress.XtraBars.Ribbon.GalleryItem)().Select(Function(i) i.Caption)))
        ' Finance shows only 0001 because 0003 is suspended.
        Assert.Equal("0001", shown("Finance"))
        Assert.Equal("0002", shown("Logistics"))
    End Sub


    <Fact>
    Public Sub Gallery_Lock_suspends_the_checked_dashboard()
        Page("0001", "Sales", "Finance")
        Page("0002", "Stock", "Finance")
        Dim g = Open("phoebus://DDBL?v45=1")
        Dim gal = g.Controls.OfType(Of velvatix.UI.Controls.velvatixGallery)().Single().GalleryControl1.Gallery
        ' Lock acts on the checked item, not on a selected one.
        gal.Groups(0).Items.Cast(Of DevExpress.XtraBars.Ribbon.GalleryItem)().First(Function(i) i.Caption = "0001").Checked = True
        g.LaunchAction("Lock")
        ' The suspension is written to the store, and the gallery drops the item.
        Assert.Equal("S", DDB.GetDDB("0001", "BE1").Suspend)
        Assert.Equal({"0002"}, gal.Groups(0).Items.Cast(Of DevExpress.XtraBars.Ribbon.GalleryItem)().Select(Function(i) i.Caption).ToArray())
    End Sub

    <Fact>
    Public Sub Dashboard_opens_blank_when_the_page_does_not_exist_and_refuses_a_hidden_one()
        ' A missing page opens as a new page of the current entity, with no gadgets.
        Dim d = Assert.IsType(Of DDBUC)(Open("phoebus://DDB?id=0007"))
        Assert.True(d.MyDDB.IsNew)
        Assert.Equal("BE1", d.MyDDB._DTB)
        Assert.Empty(d.MyGadgets())
        ' Without arguments the control also starts on a new page.
        Using noArgs As New DDBUC(Nothing)
            Assert.True(noArgs.MyDDB.IsNew)
        End Using
        ' Page 0012 of two other entities is hidden from BE3; a user refused all but dashboards may not open it.
        Page("0012", "Sales", "G")
        velvatixContext.CurrentBECode = "BE2"
        Page("0012", "Stock", "G")
        velvatixContext.CurrentBECode = "BE3"
        Directory.CreateDirectory(Folder)
        ' The first rule refuses every key to every user. The second grants ANNA only keys under
        ' velvatix.BO.Gadget.
        File.WriteAllText(Path.Combine(Folder, "USRPERM.xml"), "<USRPERMs><USRPERM><UserCode>*</UserCode><SecurityKey>*</SecurityKey><Granted>N</Granted></USRPERM>" &
            "<USRPERM><UserCode>ANNA</UserCode><SecurityKey>velvatix.BO.Gadget.*</SecurityKey><Granted>Y</Granted></USRPERM></USRPERMs>")
        ' The permission cache is invalidated so the new rules file is read.
        UsrMan.Permission.InvalidateCache()
        Try
            ' A new page is permitted. Page 0012 exists only for BE1 and BE2, so it is refused.
            Assert.True(Open("phoebus://DDB?id=0007").isPermited())
            Assert.False(Open("phoebus://DDB?id=0012").isPermited())
        Finally
            ' Removing the file and invalidating again lets later tests run without these rules.
            File.Delete(Path.Combine(Folder, "USRPERM.xml"))
            UsrMan.Permission.InvalidateCache()
        End Try
    End Sub

    ''' <summary>A dashboard with no combined layout: its gadgets come from DDB._gadgets through GadgetLoader (layout fallback).</summary>
    Private Shared Sub LinkDashboard()
        ' P1 is set to EAST and P2 is left unset, so P2's tag stays literal in the text.
        Dim d = Page("0001", "Sales", "Finance")
        d.P1 = "EAST"
        For Each g In {"H1|P1|Region [P1]", "H2|P2|Year [P2]"}
            ' Each entry splits into gadget id, watched variable and link text, for example H1, P1
            ' and "Region [P1]".
            Dim f = g.Split("|"c)
            Call New RFMSCRepository("GA4").SaveToRepositoryWithLookup(f(0), New XElement("Gadget", New XElement(f(1), True), New XElement("Text", f(2))).ToString(), False, "ANNA")
            d._gadgets("item" & f(0)) = New ChildGadget With {.GadgetId = f(0), .GadgetType = GetType(HyperLinkGadget).ToString}
        Next
        d.Save()
    End Sub

    Private Shared Function Texts(pDashboard As DDBUC) As String
        ' Ordering by id puts H1 before H2, so the result reads "Region …,Year …".
        Return String.Join(",", pDashboard.MyGadgets().OfType(Of HyperLinkGadget)().OrderBy(Function(x) x.GadgetID).Select(Function(x) FormsHost.Find(Of DevExpress.XtraEditors.HyperLinkEdit)(x).Text))
    End Function

    <Fact>
    Public Sub Dashboard_opens_by_page_with_its_gadgets()
        LinkDashboard()
        Dim d = Assert.IsType(Of DDBUC)(Open("phoebus://DDB?id=0001"))
        Assert.False(d.MyDDB.IsNew)
        Assert.Equal("Region EAST,Year [P2]", Texts(d))
    End Sub

    <Fact>
    Public Sub Only_gadgets_watching_a_changed_variable_refresh()
        LinkDashboard()
        Dim d = CType(Open("phoebus://DDB?id=0001"), DDBUC)
        ' P2 is changed without any refresh, so H2 keeps its old text.
        d.MyDDB.UpdateVariables("P2", "2025", True)
        ' Changing P1 refreshes only H1, which watches P1. H2 still shows [P2] although P2 now
        ' holds 2025.
        d.RunURLCommand("P1", "WEST")
        Assert.Equal("Region WEST,Year [P2]", Texts(d))
        ' Changing P2 refreshes H2, which now shows the new value.
        d.RunURLCommand("P2", "2026")
        Assert.Equal("Region WEST,Year 2026", Texts(d))
    End Sub

    <Fact>
    Public Sub Dashboard_saves_its_layout_on_leaving_and_restores_it()
        LinkDashboard()
        Dim d = CType(Open("phoebus://DDB?id=0001"), DDBUC)
        ' Leaving the dashboard saves its layout. The reopened one must rebuild both gadgets from
        ' it.
        d.OnNavigatedFrom(Nothing)
        Dim again = CType(Open("phoebus://DDB?id=0001"), DDBUC)
        Assert.Equal(2, again.MyGadgets().Count)
        Assert.Equal("Region EAST,Year [P2]", Texts(again))
    End Sub


    <Fact>
    Public Sub Gallery_Delete_asks_then_deletes_the_checked_dashboard()
        Page("0001", "Sales", "Finance")
        Page("0002", "Stock", "Finance")
        Dim g = Open("phoebus://DDBL?v45=1")
        Dim gal = g.Controls.OfType(Of velvatix.UI.Controls.velvatixGallery)().Single().GalleryControl1.Gallery
        gal.Groups(0).Items.Cast(Of DevExpress.XtraBars.Ribbon.GalleryItem)().First(Function(i) i.Caption = "0002").Checked = True
        Dim asked As String = Nothing
        ' LaunchAction blocks on a modal confirmation, so a timer started beforehand polls every
        ' 200 ms for a form with an OK button. It records the form's caption and labels and clicks
        ' OK.
        Dim t As New Timer With {.Interval = 200}
        AddHandler t.Tick, Sub()
                               For Each f As Form In Application.OpenForms
                                   Dim ok = f.Controls.OfType(Of Button)().FirstOrDefault(Function(b) b.Text = "OK")
                                   If ok IsNot Nothing Then asked = f.Text & ":" & String.Join(" ", f.Controls.OfType(Of Label)().Select(Function(l) l.Text)) : ok.PerformClick() : t.Stop() : Return
                               Next
                           End Sub
        t.Start()
        g.LaunchAction("Delete")
        ' Stopped again in case no dialog ever appeared.
        t.Stop()
        Assert.NotNull(asked)
        ' Only the checked page 0002 is deleted, and the gallery drops it.
        Assert.Null(DDB.GetDDB("0002", "BE1"))
        Assert.NotNull(DDB.GetDDB("0001", "BE1"))
        Assert.Equal({"0001"}, gal.Groups(0).Items.Cast(Of DevExpress.XtraBars.Ribbon.GalleryItem)().Select(Function(i) i.Caption).ToArray())
    End Sub

    <Fact>
    Public Sub Gallery_keeps_its_visible_groups()
        Page("0001", "Sales", "Finance")
        Page("0002", "Stock", "Logistics")
        Dim g = Open("phoebus://DDBL?v45=1")
        Dim gal = g.Controls.OfType(Of velvatix.UI.Controls.velvatixGallery)().Single().GalleryControl1.Gallery
        ' Hides the Logistics group before saving the gallery's layout.
        gal.Groups.Cast(Of DevExpress.XtraBars.Ribbon.GalleryItemGroup)().First(Function(x) x.Caption = "Logistics").Visible = False
        g.SaveLayout()
        ' A new gallery must restore the hidden group from the saved layout.
        Dim p2 = Open("phoebus://DDBL?v45=1")
        Dim again = p2.Controls.OfType(Of velvatix.UI.Controls.velvatixGallery)().Single().GalleryControl1.Gallery
        Assert.Equal({"Finance"}, again.Groups.Cast(Of DevExpress.XtraBars.Ribbon.GalleryItemGroup)().Where(Function(x) x.Visible).Select(Function(x) x.Caption).ToArray())
    End Sub

    <Fact>
    Public Sub Select_and_unselect_edit_the_L1_list()
        LinkDashboard()
        Dim d = CType(Open("phoebus://DDB?id=0001"), DDBUC)
        ' Selecting A a second time leaves one A, so L1 stays "A|B".
        d.RunURLCommand("select", "A")
        d.RunURLCommand("select", "B")
        d.RunURLCommand("select", "A")
        Assert.Equal("A|B", d.MyDDB.L1)
        d.RunURLCommand("unselect", "A")
        Assert.Equal("B", d.MyDDB.L1)
        ' unselectall empties the list to an empty string.
        d.RunURLCommand("unselectall", "")
        Assert.Equal("", d.MyDDB.L1)
        ' a tooltip's link runs in the dashboard that holds the control under the tooltip
        Page("0002", "Stock", "G")
        Dim host As New FormsHost
        ' A second dashboard on its own host, so the command must reach that host and not the
        ' first one.
        Dim other = FormsHost.ShowPart("phoebus://DDB?id=0002", host)
        Dim tip = DevExpress.Utils.ToolTipController.DefaultController
        tip.ActiveObject = other.Controls(0)
        ' The tooltip's hyperlink handler is private, so it is read by reflection and invoked as a
        ' click on the link would.
        Dim clicked = CType(tip.GetType().GetField("HyperlinkClickEvent", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(tip), [Delegate])
        clicked.DynamicInvoke(tip, New DevExpress.Utils.HyperlinkClickEventArgs With {.Link = "phoebus://EMPQ?emp=E1"})
        ' The link went through the dashboard holding ActiveObject to its host, with emp parsed
        ' from the query string.
        Assert.Equal("E1", host.Commands.Single().GetValueByKey("emp"))
    End Sub


    ''' <summary>Query SALES over the data-store table SALES, filtered by the dashboard variable Region; two grids and a link on it.</summary>
    Private Shared Function SalesDashboard() As DDBUC
        Dim t As New DataTable("SALES")
        t.Columns.Add("Region") : t.Columns.Add("Amount")
        t.Rows.Add("EAST", "10") : t.Rows.Add("WEST", "20") : t.Rows.Add("EAST", "30")
        DataStore.Save(t)
        Dim q As New DataTable("QD")
        q.Columns.Add("QdId") : q.Columns.Add("Source") : q.Columns.Add("Filters")
        ' This query binds its filter to a variable named Region, not to P1.
        q.Rows.Add("SALES", "SALES", "Region=[Region]")
        DataStore.Save(q)
        ' Starts from the two-link page and adds grids Q1 and Q2 on the SALES query, so the page
        ' holds four gadgets.
        LinkDashboard()
        Dim d = DDB.GetDDB("0001", "BE1")
        For Each id In {"Q1", "Q2"}
            Call New RFMSCRepository("GA4").SaveToRepositoryWithLookup(id, New XElement("Gadget", New XElement("QD", "SALES")).ToString(), False, "ANNA")
            d._gadgets("item" & id) = New ChildGadget With {.GadgetId = id, .GadgetType = GetType(GridGadget).ToString}
        Next
        d.Save()
        Return CType(Open("phoebus://DDB?id=0001"), DDBUC)
    End Function

    <Fact>
    Public Sub Query_gadgets_share_one_workbook_per_template_filtered_by_the_variables()
        Dim d = SalesDashboard()
        ' Both grids use one template, so one workbook is built under the key SALES.
        d.LaunchAction("Refresh")
        Assert.Equal({"SALES"}, d.GetCachedXLS().Keys.ToArray())
        ' Region is unset, so all three records load: header plus three rows gives 4.
        Assert.Equal(4, CInt(d.GetCachedXLS()("SALES").RowCount))
        Assert.Contains("Region", d.MyGadgets().OfType(Of GridGadget)().First().GetMonitoringVariables())
        ' A change of any variable, here P1, drops every cached workbook.
        d.RunURLCommand("P1", "WEST")
        Assert.Empty(d.GetCachedXLS())
        ' The parameter command sets the variable named in "name" to the value in "id".
        d.RunURLCommand("parameter", "id=EAST&name=Region")
        Assert.Equal("EAST", d.MyDDB.GetDashboardVariables()("Region"))
        Dim x = d.GetCachedXLS()("SALES")
        ' Header plus the two EAST records gives 3 rows. Row 3, column 2 is the second EAST
        ' amount, 30.
        Assert.Equal(3, CInt(x.RowCount))
        Assert.Equal("30", Convert.ToString(x.GetCellValue(1, 3, 2)))
    End Sub


    <Fact>
    Public Sub Parameters_opens_the_settings_flyout_and_Share_shares()
        LinkDashboard()
        Dim d = CType(Open("phoebus://DDB?id=0001"), DDBUC)
        ' Parameters shows the settings flyout as a separate form; DoEvents lets it appear before
        ' the search.
        d.LaunchAction("Parameters")
        Application.DoEvents()
        Dim s = Application.OpenForms.Cast(Of Form)().Select(Function(f) FormsHost.Find(Of DDBSettings)(f)).FirstOrDefault(Function(x) x IsNot Nothing)
        Assert.NotNull(s)
        Assert.True(s.Visible)
        ' Share writes its flag to the store, as the reread page shows.
        d.LaunchAction("Share")
        Assert.True(DDB.GetDDB("0001", "BE1").Share)
    End Sub

    <Fact>
    Public Sub Copy_saves_a_copy_with_the_same_gadgets()
        LinkDashboard()
        ' Copy only acts in design mode, and the flag is reset in Finally.
        velvatixContext.DesignMode = True
        Try
            Dim d = CType(Open("phoebus://DDB?id=0001"), DDBUC)
            d.LaunchAction("Copy")
        Finally
            velvatixContext.DesignMode = False
        End Try
        ' In a store that held only 0001, the copy is saved as page 0002, and its description
        ' includes the original's.
        Dim c = DDB.GetDDB("0002", "BE1")
        Assert.NotNull(c)
        Assert.Contains("Sales", c.Description)
        Dim again = CType(Open("phoebus://DDB?id=0002"), DDBUC)
        Assert.Equal("Region EAST,Year [P2]", Texts(again))
    End Sub


    <Fact>
    Public Sub A_gadget_that_cannot_load_shows_an_error_gadget()
        LinkDashboard()
        Dim d = DDB.GetDDB("0001", "BE1")
        ' A type name that no class has. The page must still open with an error gadget in its
        ' place.
        d._gadgets("itemZ") = New ChildGadget With {.GadgetId = "Z", .GadgetType = "velvatix.UI.Dashboard.NoSuchGadget"}
        d.Save()
        Dim ui = CType(Open("phoebus://DDB?id=0001"), DDBUC)
        Dim e = ui.MyGadgets().OfType(Of ErrorGadget)().Single()
        ' The error gadget's text names the type it could not load, and the other gadgets load as
        ' usual.
        Assert.Contains("NoSuchGadget", FormsHost.Find(Of TextBox)(e).Text)
        Assert.Equal("Region EAST,Year [P2]", Texts(ui))
    End Sub


    <Fact>
    Public Sub A_lazy_variable_waits_for_the_next_refresh()
        LinkDashboard()
        Dim d = DDB.GetDDB("0001", "BE1")
        ' A lazy P1 is saved with the page and read back on opening.
        d.P1IsLazy = True
        d.Save()
        Dim ui = CType(Open("phoebus://DDB?id=0001"), DDBUC)
        Assert.True(ui.MyDDB.P1IsLazy)
        ' The change is kept, but H1 keeps showing EAST until the next Refresh.
        ui.RunURLCommand("P1", "WEST")
        Assert.Equal("Region EAST,Year [P2]", Texts(ui))
        ui.LaunchAction("Refresh")
        Assert.Equal("Region WEST,Year [P2]", Texts(ui))
    End Sub



    <Fact>
    Public Sub Gallery_double_click_opens_the_dashboard()
        LinkDashboard()
        Dim g = Open("phoebus://DDBL?v45=1")
        Dim h As New FormsHost
        ' Wiring to h makes the commands the gallery sends land in h.Commands.
        g.WireUpTo(h)
        Dim gal = g.Controls.OfType(Of velvatix.UI.Controls.velvatixGallery)().Single().GalleryControl1.Gallery
        Dim item = gal.Groups(0).Items.Cast(Of DevExpress.XtraBars.Ribbon.GalleryItem)().Single()
        ' The gallery's double-click handler is not public, so it is invoked by reflection with
        ' the only item.
        gal.GetType().GetMethod("DoubleClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(gal, {item})
        Dim sent = h.Commands.Single()
        ' The sent command builds a dashboard on the double-clicked page.
        Dim d = Assert.IsType(Of DDBUC)(UCPartFactory.GetPart(sent))
        Assert.Equal("0001", d.MyDDB.DdbPage)
    End Sub


    <Fact>
    Public Sub A_dashboard_with_every_gadget_kind_on_a_query_opens_and_refreshes()
        Dim d0 = SalesDashboard()
        Dim d = DDB.GetDDB("0001", "BE1")
        ' Fifteen more gadget kinds, each a definition on the SALES query.
        For Each t In {GetType(BandGridGadget), GetType(GridLVGadget), GetType(ListGadget), GetType(TreeGadget), GetType(PivotGadget), GetType(ChartGadget),
                GetType(MapGadget), GetType(TileGadget), GetType(ButtonGadget), GetType(BrowserGadget), GetType(ExcelGadget), GetType(SpreadGadget),
                GetType(GaugeGadget), GetType(TextGadget), GetType(RangeControlGadget)}
            ' The ids take a K prefix plus the type name, so they cannot clash with H1, H2, Q1 or
            ' Q2.
            Call New RFMSCRepository("GA4").SaveToRepositoryWithLookup("K" & t.Name, New XElement("Gadget", New XElement("QD", "SALES")).ToString(), False, "ANNA")
            d._gadgets("itemK" & t.Name) = New ChildGadget With {.GadgetId = "K" & t.Name, .GadgetType = t.ToString}
        Next
        d.Save()
        Dim ui = CType(Open("phoebus://DDB?id=0001"), DDBUC)
        ' Fifteen new gadgets plus the four of SalesDashboard gives 19, and none may fall back to
        ' an error gadget.
        Assert.Equal(19, ui.MyGadgets().Count)
        Assert.Empty(ui.MyGadgets().OfType(Of ErrorGadget)())
        ui.LaunchAction("Refresh")
        ' All kinds share the single cached SALES workbook.
        Assert.Equal({"SALES"}, ui.GetCachedXLS().Keys.ToArray())
    End Sub


    <Fact>
    Public Sub Reset_layout_keeps_a_backup_and_the_gadgets()
        LinkDashboard()
        Dim ui = CType(Open("phoebus://DDB?id=0001"), DDBUC)
        ' Reset keeps both gadgets and leaves a backup layout file.
        ui.LaunchAction("cmnResetLayout")
        Assert.Equal(2, ui.MyGadgets().Count)
        ' the action's caption comes from the vocabulary seeded at the first start
        SatResourceProxy.CurrentLanguage = "EN"
        ' The vocabulary cache is dropped and reloaded in English, so the action caption is read
        ' in that language.
        PS.VOCAs.InvalidateCache()
        PS.VOCAs.GetVOCAs()
        Assert.Contains("Reset layout", ui.MyContentContainerActions().Select(Function(a) a.Caption))
        ' The backup name holds the entity BE1 and the page 0001. It lives in the same folder as
        ' the layout files.
        Assert.NotEmpty(Directory.GetFiles(Path.GetDirectoryName(FileRepository.FullLayoutFileName("x")), "DDB_BE1_0001_*.dlo"))
    End Sub


    <Fact>
    Public Sub Gallery_Create_opens_a_new_dashboard_in_design_mode()
        Dim g = Open("phoebus://DDBL?v45=1")
        Dim h As New FormsHost
        g.WireUpTo(h)
        ' Outside design mode Create sends nothing.
        g.LaunchAction("Create")
        Assert.Empty(h.Commands)
        velvatixContext.DesignMode = True
        Try
            g.LaunchAction("Create")
        Finally
            velvatixContext.DesignMode = False
        End Try
        ' In design mode Create sends one command that opens a new page. In an empty store that
        ' page is 0001.
        Dim d = Assert.IsType(Of DDBUC)(UCPartFactory.GetPart(h.Commands.Single()))
        Assert.True(d.MyDDB.IsNew)
        Assert.Equal("0001", d.MyDDB.DdbPage)
    End Sub


    <Fact>
    Public Sub Excel_view_renders_the_query_range_with_links()
        SalesDashboard()
        ' Declared as Object, so the calls on xls below bind late.
        Dim xls As Object = Nothing
        ' Region = WEST keeps only the WEST record in the query range.
        FlexelReporter.CreateReportInMemory(xls, velvatix.BO.SQLBuilder.QD.GetQD("SALES"), "SALES", New Dictionary(Of String, String) From {{"Region", "WEST"}})
        Dim htm = New Xls2Htm(xls, "SALES").BuildHtmlForm("SALES")
        Assert.Contains("<td>Region</td><td>Amount</td>", htm)
        Assert.Contains("<td>WEST</td><td>20</td>", htm)
        ' Writing a link into sheet 1, row 2, column 2 makes the next render wrap that cell in an
        ' anchor.
        xls.SetCellValue(1, 2, 2, "lanletec://P1?id=WEST")
        Assert.Contains("<td>WEST</td><td><a href=""lanletec://P1?id=WEST"">", New Xls2Htm(xls, "SALES").BuildHtmlForm("SALES"))
        Assert.DoesNotContain("EAST", htm)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Try
            ' An IOException, such as a file still in use, is ignored so cleanup cannot fail the
            ' test.
            Directory.Delete(Folder, True)
        Catch ex As IOException
        End Try
    End Sub
End Class
