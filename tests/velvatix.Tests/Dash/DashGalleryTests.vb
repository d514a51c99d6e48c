Imports System.IO
Imports velvatix.BO
Imports velvatix.BO.Gadget
Imports velvatix.Helper
Imports velvatix.Helper.Context
Imports velvatix.UI
Imports velvatix.UI.Dashboard

''' <summary>The dashboard gallery's Group and Refresh.</summary>
<Collection("store")>
Public Class DashGalleryTests
    Implements IDisposable

    ''' <summary>
    ''' One folder per instance under the temp path, removed in Dispose.
    ''' </summary>
    Private ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "vdgal_" & Guid.NewGuid().ToString("N"))

    Public Sub New()
        StoreSettings.DataFolder = Folder
        velvatixContext.CurrentUserCode = "ANNA"
        ' Dashboards are read back with "BE1", the business entity set here.
        velvatixContext.CurrentBECode = "BE1"
    End Sub

    Private Shared Sub Page(pPage As String, pGroup As String)
        ' Saves a blank dashboard with the given page and group; its description is "D" plus the
        ' page, e.g. "D0002".
        Dim d = DDB.BlankDDB()
        d.DdbPage = pPage : d.Description = "D" & pPage : d.Group = pGroup
        d.Save()
    End Sub

    Private Shared Function Gallery() As UCBase
        Return FormsHost.ShowPart("phoebus://DDBL?v45=1")
    End Function

    ''' <summary>
    ''' A stable text of the gallery: groups sorted by caption, each as caption, colon and its item
    ''' captions joined by commas, groups joined by semicolons, e.g. "Finance:0001;Logistics:0002".
    ''' </summary>
    Private Shared Function Shown(pGallery As UCBase) As String
        Dim gal = pGallery.Controls.OfType(Of velvatix.UI.Controls.velvatixGallery)().Single().GalleryControl1.Gallery
        Return String.Join(";", gal.Groups.Cast(Of DevExpress.XtraBars.Ribbon.GalleryItemGroup)().OrderBy(Function(g) g.Caption).
            Select(Function(g) g.Caption & ":" & String.Join(",", g.Items.Cast(Of DevExpress.XtraBars.Ribbon.GalleryItem)().Select(Function(i) i.Caption))))
    End Function

    <Fact>
    Public Sub Group_moves_the_checked_dashboards_to_the_group_typed()
        Page("0001", "Finance")
        Page("0002", "Finance")
        Dim g = Gallery()
        Dim gal = g.Controls.OfType(Of velvatix.UI.Controls.velvatixGallery)().Single().GalleryControl1.Gallery
        ' Both pages are in "Finance", the only group, so Groups(0) holds "0002", which gets
        ' ticked.
        gal.Groups(0).Items.Cast(Of DevExpress.XtraBars.Ribbon.GalleryItem)().First(Function(i) i.Caption = "0002").Checked = True
        ' what the group panel sends with the name typed
        g.RunURLCommand(New velvatixCmdArgs("MoveToGroup", "Logistics"))
        ' The move must be saved, and the gallery regrouped to match.
        Assert.Equal("Logistics", DDB.GetDDB("0002", "BE1").Group)
        Assert.Equal("Finance:0001;Logistics:0002", Shown(g))
    End Sub

    <Fact>
    Public Sub Refresh_lists_dashboards_made_since_the_gallery_opened()
        Page("0001", "Finance")
        Dim g = Gallery()
        ' Made after the gallery opened, so only Refresh can list it.
        Page("0002", "Finance")
        g.LaunchAction("Refresh")
        Assert.Equal("Finance:0001,0002", Shown(g))
    End Sub

    <Fact>
    Public Sub A_link_with_a_dashboard_description_opens_that_dashboard()
        Page("0001", "Finance")
        Page("0002", "Finance")
        ' The link's id "D0002" is a description from Page, and must resolve to the dashboard with
        ' page "0002".
        Dim d = Assert.IsType(Of DDBUC)(UCPartFactory.GetPart(velvatixCmdArgs.NewArgsFromURLLink("phoebus://DDB?id=D0002")))
        Assert.Equal("0002", d.MyDDB.DdbPage)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Try
            ' As in the other classes, IOException, including a folder that was never created, is
            ' ignored.
            Directory.Delete(Folder, True)
        Catch ex As IOException
        End Try
    End Sub
End Class
