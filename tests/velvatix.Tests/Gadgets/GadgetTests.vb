Imports System.IO
Imports velvatix.BO
Imports velvatix.BO.Gadget
Imports velvatix.Helper
Imports velvatix.Helper.Context
Imports velvatix.UI
Imports velvatix.UI.Dashboard

''' <summary>The gadgets as a dashboard shows them: query SALES (table SALES: Region, Parent, Amount, Year) feeds them.</summary>
<Collection("store")>
Public Class GadgetTests
    Implements IDisposable

    ''' <summary>
    ''' Each instance writes to a folder of its own under the temp path, which Dispose removes.
    ''' </summary>
    Private ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "vgad_" & Guid.NewGuid().ToString("N"))

    ''' <summary>
    ''' Sets the store folder, user code and BE code, then stores table SALES and query definition
    ''' SALES. Through Parent, the rows form a tree: ALL (no parent) over EAST and WEST, and EAST
    ''' over NORTH. Their amounts are 5, 10, 20 and 30.
    ''' </summary>
    Public Sub New()
        StoreSettings.DataFolder = Folder
        velvatixContext.CurrentUserCode = "ANNA"
        velvatixContext.CurrentBECode = "BE1"
        Dim t As New DataTable("SALES")
        t.Columns.Add("Region") : t.Columns.Add("Parent") : t.Columns.Add("Amount") : t.Columns.Add("Year")
        t.Rows.Add("EAST", "ALL", "10", "2025") : t.Rows.Add("WEST", "ALL", "20", "2025") : t.Rows.Add("NORTH", "EAST", "30", "2026") : t.Rows.Add("ALL", "", "5", "2026")
        DataStore.Save(t)
        Dim q As New DataTable("QD")
        q.Columns.Add("QdId") : q.Columns.Add("Source") : q.Columns.Add("Filters")
        ' The query reads table SALES with filter Region=[Region]. Every test expects all four
        ' rows, so this filter does not narrow them here.
        q.Rows.Add("SALES", "SALES", "Region=[Region]")
        DataStore.Save(q)
    End Sub

    ''' <summary>Dashboard 0001 with the gadgets (type, settings) stored as the dashboard keeps them, opened as the shell opens it.</summary>
    Private Shared Function Open(ParamArray pGadgets() As Tuple(Of Type, XElement)) As DDBUC
        ' Builds page 0001. Each gadget's settings are stored in repository GA4 under id K0, K1, …
        ' by position, and the gadget map gets key "itemK<i>" with the type name. Because of this,
        ' a later setting such as _chartGadget=K0 refers to the first gadget passed in.
        Dim d = DDB.BlankDDB()
        d.DdbPage = "0001" : d.Description = "Sales" : d.Group = "G"
        For i = 0 To pGadgets.Length - 1
            Dim id = "K" & i
            Call New RFMSCRepository("GA4").SaveToRepositoryWithLookup(id, pGadgets(i).Item2.ToString(), False, "ANNA")
            d._gadgets("item" & id) = New ChildGadget With {.GadgetId = id, .GadgetType = pGadgets(i).Item1.ToString}
        Next
        d.Save()
        ' Opening through the link after d.Save makes the dashboard rebuild its gadgets from what
        ' was stored, not from the objects in memory.
        Return Show("phoebus://DDB?id=0001")
    End Function

    Private Shared Function Show(pCmd As String) As DDBUC
        ' ShowPart is called without a host, so these dashboard tests check control state and
        ' MyDDB rather than recorded alerts or commands.
        Return CType(FormsHost.ShowPart(pCmd), DDBUC)
    End Function

    ''' <summary>A gadget on query SALES with these settings.</summary>
    Private Shared Function G(pType As Type, ParamArray pSettings() As String) As Tuple(Of Type, XElement)
        Dim x As New XElement("Gadget", New XElement("QD", "SALES"))
        For Each s In pSettings
            Dim kv = s.Split({"="c}, 2)
            x.SetElementValue(kv(0), kv(1))
        Next
        Return Tuple.Create(pType, x)
    End Function

    ''' <summary>
    ''' Single requires exactly one gadget of type T on the dashboard.
    ''' </summary>
    Private Shared Function Gadget(Of T As UCGadget)(pDashboard As DDBUC) As T
        Return pDashboard.MyGadgets().OfType(Of T)().Single()
    End Function

    <Fact>
    Public Sub Grid_cards_and_list_show_the_query_rows()
        ' The plain grid, the card (layout view) grid and the list must each show the four query
        ' rows. The list's WinExplorer view takes its text and description columns from the
        ' _TextColumn and _DescriptionColumn settings.
        Dim d = Open(G(GetType(GridGadget)), G(GetType(GridLVGadget)), G(GetType(ListGadget), "_TextColumn=Region", "_DescriptionColumn=Amount"))
        For Each gad In {CType(Gadget(Of GridGadget)(d), UCGadget), Gadget(Of GridLVGadget)(d), Gadget(Of ListGadget)(d)}
            Assert.Equal(4, FormsHost.Find(Of DevExpress.XtraGrid.GridControl)(gad).MainView.RowCount)
        Next
        Assert.IsType(Of DevExpress.XtraGrid.Views.Layout.LayoutView)(FormsHost.Find(Of DevExpress.XtraGrid.GridControl)(Gadget(Of GridLVGadget)(d)).MainView)
        Dim list = CType(FormsHost.Find(Of DevExpress.XtraGrid.GridControl)(Gadget(Of ListGadget)(d)).MainView, DevExpress.XtraGrid.Views.WinExplorer.WinExplorerView)
        Assert.Equal("Region", list.ColumnSet.TextColumn.FieldName)
        Assert.Equal("Amount", list.ColumnSet.DescriptionColumn.FieldName)
    End Sub

    <Fact>
    Public Sub Band_grid_takes_its_bands_from_the_header_range_of_its_template()
        ' Each entry reads as letter, row digit, '=', text. Asc(letter) - 64 turns A, B, C into
        ' columns 1, 2, 3, so "B2=Amount" puts Amount in row 2, column 2. Only single-letter
        ' columns and single-digit rows parse this way.
        Dim x As New FlexCel.XlsAdapter.XlsFile(True)
        For Each c In {"A1=Region", "B1=Sales", "A2=Region", "B2=Amount", "C2=Year"}
            x.SetCellValue(CInt(c(1).ToString()), Asc(c(0)) - 64, c.Substring(3))
        Next
        x.SetNamedRange(New FlexCel.Core.TXlsNamedRange("HDR", 1, 1, 1, 2, 3))
        ' The template is saved where FlexcelRepository looks up SALESB, and the gadget's
        ' _headerRange setting names the range HDR.
        x.Save(FlexcelRepository.GetTemplateName("SALESB"))
        Dim d = Open(G(GetType(BandGridGadget), "ExcelTemplate=SALESB", "_headerRange=HDR"))
        Dim v = CType(FormsHost.Find(Of DevExpress.XtraGrid.GridControl)(Gadget(Of BandGridGadget)(d)).MainView, DevExpress.XtraGrid.Views.BandedGrid.BandedGridView)
        ' The band captions must be Region and Sales. The columns under the second band must be
        ' Amount and Year, the texts of B2 and C2. All four rows must show.
        Assert.Equal({"Region", "Sales"}, v.Bands.Cast(Of DevExpress.XtraGrid.Views.BandedGrid.GridBand)().Select(Function(b) b.Caption).ToArray())
        Assert.Equal({"Amount", "Year"}, v.Columns.Cast(Of DevExpress.XtraGrid.Columns.GridColumn)().Where(Function(c) CType(c, DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn).OwnerBand Is v.Bands(1)).Select(Function(c) c.FieldName).ToArray())
        Assert.Equal(4, v.RowCount)
    End Sub

    ''' <summary>A gadget added in the customization form and set up in its property grid, kept when the dashboard is left.</summary>
    <Fact>
    Public Sub A_tree_set_up_in_the_customization_form_shows_its_hierarchy_when_opened_again()
        ' The tree item is added the way the layout control adds a fixed item: set its owner,
        ' initialize it, create its control, then add it to the root group.
        Dim d = Show("phoebus://DDB?id=0001")
        Dim root = CType(d.Controls.Find("root", True)(0), DevExpress.XtraLayout.LayoutControl)
        Dim item As New TreeGadgetLayoutItem With {.Name = "itemTree"}
        Dim fixedItem = CType(item, DevExpress.XtraLayout.IFixedLayoutControlItem)
        fixedItem.Owner = root
        fixedItem.OnInitialize()
        item.Control = fixedItem.OnCreateControl()
        root.Root.AddItem(item)
        ' No settings document exists for this gadget, so its query id is set directly on the
        ' control.
        CType(item.Control, UCGadget)._qdID = "SALES"
        ' The properties object wraps the item. Setting the key field, parent field and title
        ' through it is what the property grid does.
        Dim p As New TreeGadgetLayoutItemProperties With {.WrappedObject = item}
        p.KeyFieldName = "Region"
        p.ParentFieldName = "Parent"
        p.Title = "Regions"
        ' Leaving the dashboard must store the new gadget. The second Show must rebuild it with
        ' ALL as the only root, EAST and WEST under it, and NORTH under EAST.
        d.OnNavigatedFrom(Nothing)
        Dim tg = Gadget(Of TreeGadget)(Show("phoebus://DDB?id=0001"))
        Dim tree = FormsHost.Find(Of DevExpress.XtraTreeList.TreeList)(tg)
        Assert.Equal("ALL", tree.Nodes.Single().GetValue("Region"))
        Assert.Equal({"EAST", "WEST"}, tree.Nodes(0).Nodes.Cast(Of DevExpress.XtraTreeList.Nodes.TreeListNode)().Select(Function(n) CStr(n.GetValue("Region"))).ToArray())
        Assert.Equal("NORTH", tree.Nodes(0).Nodes(0).Nodes.Single().GetValue("Region"))
    End Sub

    <Fact>
    Public Sub Gadgets_taller_than_the_dashboard_scroll_it_down_only()
        ' Two gadgets from the store; the window is then made only 250 high.
        Dim d = Open(G(GetType(GridGadget)), G(GetType(TreeGadget)))
        Dim root = CType(d.Controls.Find("root", True)(0), DevExpress.XtraLayout.LayoutControl)
        ' The window made lower than the gadgets: they scroll down and keep the view's width.
        d.FindForm().Height = 250
        ' DoEvents lets the resize reach the layout control before its scroll bars are read.
        Application.DoEvents()
        Assert.True(root.VerticalScroll.Visible)
        Assert.False(root.HorizontalScroll.Visible)
    End Sub

    <Fact>
    Public Sub A_pivot_given_a_template_range_in_its_property_grid_offers_the_fields_of_the_range()
        ' The pivot item is added by hand, like the tree item, next to a grid gadget.
        Dim d = Open(G(GetType(GridGadget)))
        Dim root = CType(d.Controls.Find("root", True)(0), DevExpress.XtraLayout.LayoutControl)
        Dim item As New PivotGadgetLayoutItem With {.Name = "itemPivot"}
        Dim fixedItem = CType(item, DevExpress.XtraLayout.IFixedLayoutControlItem)
        fixedItem.Owner = root
        fixedItem.OnInitialize()
        item.Control = fixedItem.OnCreateControl()
        root.Root.AddItem(item)
        Dim p As New PivotGadgetLayoutItemProperties With {.WrappedObject = item}
        p.Template = "SALES"
        ' The converter lists the choices offered for the Template value, through a Ctx whose
        ' Instance is the properties object. "SALES" must be among them.
        Assert.Contains("SALES", New TemplateNameRangeConverter().GetStandardValues(New Ctx(p)).Cast(Of Object)().Select(Function(x) Convert.ToString(x)))
        p.DisplayRange = "SALES"
        ' After DisplayRange is set to SALES, the pivot's fields must be the four SALES columns,
        ' in table order.
        Dim pivot = FormsHost.Find(Of DevExpress.XtraPivotGrid.PivotGridControl)(CType(item.Control, PivotGadget))
        Assert.Equal({"Region", "Parent", "Amount", "Year"}, pivot.Fields.Cast(Of DevExpress.XtraPivotGrid.PivotGridField)().Select(Function(f) f.FieldName).ToArray())
    End Sub

    ''' <summary>
    ''' A minimal ITypeDescriptorContext. Only Instance carries a value. Container and
    ''' PropertyDescriptor are Nothing, GetService returns Nothing, and OnComponentChanging always
    ''' allows the change.
    ''' </summary>
    Private Class Ctx
        Implements System.ComponentModel.ITypeDescriptorContext
        Private ReadOnly _instance As Object
        Public Sub New(pInstance As Object)
            _instance = pInstance
        End Sub
        Public ReadOnly Property Container As System.ComponentModel.IContainer Implements System.ComponentModel.ITypeDescriptorContext.Container
        Public ReadOnly Property Instance As Object Implements System.ComponentModel.ITypeDescriptorContext.Instance
            Get
                Return _instance
            End Get
        End Property
        Public ReadOnly Property PropertyDescriptor As System.ComponentModel.PropertyDescriptor Implements System.ComponentModel.ITypeDescriptorContext.PropertyDescriptor
        Public Sub OnComponentChanged() Implements System.ComponentModel.ITypeDescriptorContext.OnComponentChanged
        End Sub
        Public Function OnComponentChanging() As Boolean Implements System.ComponentModel.ITypeDescriptorContext.OnComponentChanging
            Return True
        End Function
        Public Function GetService(serviceType As Type) As Object Implements IServiceProvider.GetService
            Return Nothing
        End Function
    End Class

    <Fact>
    Public Sub Pivot_sums_by_region_and_drills_down_to_the_rows_of_a_cell()
        Dim d = Open(G(GetType(PivotGadget)))
        Dim pivot = FormsHost.Find(Of DevExpress.XtraPivotGrid.PivotGridControl)(Gadget(Of PivotGadget)(d))
        ' Region goes to the row area and Amount to the data area, giving a sum per region.
        ' RefreshData applies the new areas before the table is read.
        pivot.Fields("Region").Area = DevExpress.XtraPivotGrid.PivotArea.RowArea
        pivot.Fields("Amount").Area = DevExpress.XtraPivotGrid.PivotArea.DataArea
        pivot.RefreshData()
        Dim shown As String = Nothing
        ' The drill-down opens a modal form that blocks the double-click call. This timer ticks in
        ' that form's message loop, reads the Region column of its grid into shown, and closes the
        ' form so the call returns. If no modal form with a grid appears, shown stays Nothing.
        Dim t As New Timer With {.Interval = 200}
        AddHandler t.Tick, Sub()
                               For Each f As Form In Application.OpenForms
                                   Dim grid = FormsHost.Find(Of DevExpress.XtraGrid.GridControl)(f)
                                   If grid Is Nothing OrElse f.Modal = False Then Continue For
                                   shown = String.Join(",", Enumerable.Range(0, grid.MainView.RowCount).Select(Function(r) CType(grid.MainView, DevExpress.XtraGrid.Views.Grid.GridView).GetRowCellValue(r, "Region")))
                                   t.Stop()
                                   f.Close()
                                   Return
                               Next
                           End Sub
        t.Start()
        Dim table = FormsHost.Find(Of DataGridView)(pivot)
        ' Only one row has region WEST (amount 20), so its sum cell in column 1 must read "20".
        Dim row = table.Rows.Cast(Of DataGridViewRow)().First(Function(r) Convert.ToString(r.Cells(0).Value) = "WEST")
        Assert.Equal("20", Convert.ToString(row.Cells(1).Value))
        ' OnCellDoubleClick is protected, so it is invoked by reflection on the WEST sum cell. The
        ' drill-down must list only the WEST row.
        table.GetType().GetMethod("OnCellDoubleClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(table, {New DataGridViewCellEventArgs(1, row.Index)})
        ' Stopping here also covers the case where no dialog appeared, so the timer cannot fire
        ' into later tests.
        t.Stop()
        Assert.Equal("WEST", shown)
    End Sub

    <Fact>
    Public Sub Chart_draws_the_value_column_over_the_argument_column()
        ' Region is the argument and Amount is series 1. The chart must hold exactly one series,
        ' bound to all four query rows.
        Dim d = Open(G(GetType(ChartGadget), "_XAxisName=Region", "_Series1=Amount"))
        Dim chart = FormsHost.Find(Of DevExpress.XtraCharts.ChartControl)(Gadget(Of ChartGadget)(d))
        Dim s = chart.Series.Cast(Of DevExpress.XtraCharts.Series)().Single()
        Assert.Equal("Region", s.ArgumentDataMember)
        Assert.Equal(4, CType(chart.DataSource, DataTable).Rows.Count)
    End Sub

    <Fact>
    Public Sub Map_joins_the_rows_to_the_shapes_by_their_id()
        ' The .shp and .dbf files go through ShapeRepository under the base name Regions, which
        ' _mapFile refers to.
        ShapeRepository.UploadShape("Regions.shp", Convert.FromBase64String("AAAnCgAAAAAAAAAAAAAAAAAAAAAAAAAAAAAA/ugDAAAFAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAADRAAAAAAAAANEAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAEAAABABQAAAAAAAAAAACRAAAAAAAAAAAAAAAAAAAA0QAAAAAAAACRAAQAAAAUAAAAAAAAAAAAAAAAAJEAAAAAAAAAAAAAAAAAAADRAAAAAAAAAAAAAAAAAAAA0QAAAAAAAACRAAAAAAAAAJEAAAAAAAAAkQAAAAAAAACRAAAAAAAAAAAAAAAACAAAAQAUAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAJEAAAAAAAAAkQAEAAAAFAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAAkQAAAAAAAAAAAAAAAAAAAJEAAAAAAAAAkQAAAAAAAAAAAAAAAAAAAJEAAAAAAAAAAAAAAAAAAAAAAAAAAAwAAAEAFAAAAAAAAAAAAAAAAAAAAAAAkQAAAAAAAADRAAAAAAAAANEABAAAABQAAAAAAAAAAAAAAAAAAAAAAAAAAACRAAAAAAAAANEAAAAAAAAAkQAAAAAAAADRAAAAAAAAANEAAAAAAAAAAAAAAAAAAADRAAAAAAAAAAAAAAAAAAAAkQA=="))
        ShapeRepository.UploadShape("Regions.dbf", Convert.FromBase64String("A34MDwMAAABBAAsAAAAAAAAAAAAAAAAAAAAAAAAAAABDT0RFAAAAAAAAAEMAAAAACgAAAAAAAAAAAAAAAAAAAA0gRUFTVCAgICAgICBXRVNUICAgICAgIE5PUlRIICAgICAa"))
        Dim d = Open(G(GetType(MapGadget), "_mapFile=Regions.shp", "_shapeId=CODE", "_shapeValue=Amount"))
        Dim lines = FormsHost.Find(Of DevExpress.XtraMap.MapControl)(Gadget(Of MapGadget)(d)).GetPrintLines()
        ' The first print line holds the tab-separated column names. Columns are found by name, so
        ' their order does not matter. The expected lines pair codes EAST, WEST and NORTH with
        ' their rows' Amount; ALL has none.
        Dim names = lines(0).Split(ControlChars.Tab).ToList()
        Assert.Equal({"EAST 10", "WEST 20", "NORTH 30"}, lines.Skip(1).Select(Function(l) l.Split(ControlChars.Tab)).Select(Function(c) c(names.IndexOf("CODE")) & " " & c(names.IndexOf("Amount"))).ToArray())
    End Sub

    <Fact>
    Public Sub Tiles_show_a_tile_per_row_with_the_mapped_columns()
        ' _code, _text and _textA1 map columns onto tiles. Each tile's element texts, joined by
        ' spaces, must read as region and amount, one tile per row in stored order.
        Dim d = Open(G(GetType(TileGadget), "_code=Region", "_text=Region", "_textA1=Amount"))
        Dim tiles = FormsHost.Find(Of DevExpress.XtraEditors.TileControl)(Gadget(Of TileGadget)(d))
        Dim items = tiles.Groups.Cast(Of DevExpress.XtraEditors.TileGroup)().SelectMany(Function(grp) grp.Items.Cast(Of DevExpress.XtraEditors.TileItem)()).ToList()
        Assert.Equal({"EAST 10", "WEST 20", "NORTH 30", "ALL 5"}, items.Select(Function(i) String.Join(" ", i.Elements.Cast(Of DevExpress.XtraEditors.TileItemElement)().Select(Function(e) e.Text))).ToArray())
        ' a tile made large is large again when the saved arrangement is opened
        items(1).ItemSize = DevExpress.XtraEditors.TileItemSize.Large
        ' The arrangement is saved to a string, compressed, and passed as _tileLayout to a newly
        ' opened dashboard. There the second tile (WEST) must be Large again.
        Dim saved = Compressor.Compress(Extensions.TileControlExtentions.SaveLayoutToString(tiles))
        tiles = FormsHost.Find(Of DevExpress.XtraEditors.TileControl)(Gadget(Of TileGadget)(Open(G(GetType(TileGadget), "_code=Region", "_text=Region", "_textA1=Amount", "_tileLayout=" & saved))))
        Assert.Equal(DevExpress.XtraEditors.TileItemSize.Large, tiles.Groups.Cast(Of DevExpress.XtraEditors.TileGroup)().SelectMany(Function(grp) grp.Items.Cast(Of DevExpress.XtraEditors.TileItem)())(1).ItemSize)
    End Sub

    <Fact>
    Public Sub A_button_sets_the_dashboard_variable_a_link_watches()
        ' These two gadgets are built without a QD element. The button's _selectCommand link sets
        ' P1 to WEST. The hyperlink has P1 set to True and replaces [P1] in its text with the
        ' variable's value.
        Dim d = Open(Tuple.Create(GetType(ButtonGadget), New XElement("Gadget", New XElement("Text", "Pick"), New XElement("_selectCommand", "phoebus://P1?id=WEST"))),
                     Tuple.Create(GetType(HyperLinkGadget), New XElement("Gadget", New XElement("P1", True), New XElement("Text", "Region [P1]"))))
        FormsHost.Find(Of DevExpress.XtraEditors.SimpleButton)(Gadget(Of ButtonGadget)(d)).PerformClick()
        Assert.Equal("WEST", d.MyDDB.P1)
        Assert.Equal("Region WEST", FormsHost.Find(Of DevExpress.XtraEditors.HyperLinkEdit)(Gadget(Of HyperLinkGadget)(d)).Text)
    End Sub

    <Fact>
    Public Sub Excel_gadget_shows_its_range_and_a_link_runs_its_command()
        Dim x As New FlexCel.XlsAdapter.XlsFile(True)
        ' Cell B1 holds link text, so the view must show it as a link cell. OnCellContentClick is
        ' protected and is invoked by reflection; clicking there must run the link and set P1 to
        ' WEST.
        x.SetCellValue(1, 1, "West") : x.SetCellValue(1, 2, "lanletec://P1?id=WEST")
        x.SetNamedRange(New FlexCel.Core.TXlsNamedRange("PAGE", 1, 1, 1, 1, 2))
        x.Save(FlexcelRepository.GetTemplateName("LINKS"))
        Dim d = Open(Tuple.Create(GetType(ExcelGadget), New XElement("Gadget", New XElement("ExcelTemplate", "LINKS"), New XElement("DisplayRange", "PAGE"))))
        Dim view = FormsHost.Find(Of DataGridView)(Gadget(Of ExcelGadget)(d))
        Assert.Equal("West", view.Rows(0).Cells(0).Value)
        Assert.IsType(Of DataGridViewLinkCell)(view.Rows(0).Cells(1))
        view.GetType().GetMethod("OnCellContentClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(view, {New DataGridViewCellEventArgs(1, 0)})
        Assert.Equal("WEST", d.MyDDB.P1)
    End Sub

    <Fact>
    Public Sub Gauge_and_text_show_the_first_value_of_their_range()
        ' The gauge's digital text must be "10". The text gadget must list the rows one per line,
        ' with values separated by spaces, starting "EAST ALL 10 2025".
        Dim d = Open(G(GetType(GaugeGadget), "_gaugeType=DigitalGauge"), G(GetType(TextGadget)), G(GetType(SpreadGadget)))
        Dim gauge = FormsHost.Find(Of DevExpress.XtraGauges.Win.GaugeControl)(Gadget(Of GaugeGadget)(d))
        Assert.Equal("10", CType(gauge.Gauges.Single(), DevExpress.XtraGauges.Win.Gauges.Digital.DigitalGauge).Text)
        Assert.StartsWith("EAST ALL 10 2025" & Environment.NewLine & "WEST ALL 20 2025", FormsHost.Find(Of DevExpress.XtraEditors.LabelControl)(Gadget(Of TextGadget)(d)).Text)
    End Sub

    <Fact>
    Public Sub A_range_chosen_on_a_chart_narrows_the_chart_and_runs_the_range_command()
        ' _chartGadget=K0 names the first gadget by its position id, so the range control's client
        ' must be that chart. [from] and [to] in _rangeCommand take the argument values at the
        ' ends of the chosen range.
        Dim d = Open(G(GetType(ChartGadget), "_XAxisName=Region", "_Series1=Amount"), G(GetType(RangeControlGadget), "_chartGadget=K0", "_rangeCommand=phoebus://P1?id=[from]:[to]"))
        Dim range = FormsHost.Find(Of DevExpress.XtraEditors.RangeControl)(Gadget(Of RangeControlGadget)(d))
        Assert.Same(FormsHost.Find(Of DevExpress.XtraCharts.ChartControl)(Gadget(Of ChartGadget)(d)), range.Client)
        For Each m In {"OnMouseDown", "OnMouseUp"}
            ' The mouse goes down at 30% and up at 70% of the width; with a width of 400 that is x
            ' = 120 and x = 280. The chosen span must run from WEST to NORTH.
            Dim x = CInt(range.Width * If(m = "OnMouseDown", 0.3, 0.7))
            range.GetType().GetMethod(m, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(range, {New MouseEventArgs(MouseButtons.Left, 1, x, 10, 0)})
        Next
        Assert.Equal("WEST:NORTH", d.MyDDB.P1)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The delete may throw an IOException, including DirectoryNotFoundException, which derives
        ' from it. Such an exception is swallowed, so cleanup never fails a test, though the
        ' folder may then remain.
        Try
            Directory.Delete(Folder, True)
        Catch ex As IOException
        End Try
    End Sub
End Class
