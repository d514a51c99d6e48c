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

    Private ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "vdash_" & Guid.NewGuid().ToString("N"))

    Public Sub New()
        StoreSettings.DataFolder = Folder
        velvatixContext.CurrentUserCode = "ANNA"
        velvatixContext.CurrentBECode = "BE1"
    End Sub

    Private Shared Function Page(pPage As String, pDescription As String, pGroup As String) As DDB
        Dim d = DDB.BlankDDB()
        d.DdbPage = pPage : d.Description = pDescription : d.Group = pGroup
        Return d.Save()
    End Function

    ''' <summary>Opens a part as the shell does (UCPartFactory) on a shown form.</summary>
    Private Shared Function Open(pCmd As String) As UCBase
        Dim part = UCPartFactory.GetPart(velvatixCmdArgs.NewArgsFromURLLink(pCmd))
        Dim f As New Form With {.ShowInTaskbar = False}
        part.Dock = DockStyle.Fill
        f.Controls.Add(part)
        f.Show()
        Application.DoEvents()
        Return part
    End Function

    <Fact>
    Public Sub Gallery_lists_active_dashboards_by_group()
        Page("0001", "Sales", "Finance")
        Page("0002", "Stock", "Logistics")
        Dim locked = Page("0003", "Old", "Finance") : locked.Suspend = "S" : locked.Save()
        Dim g = Open("phoebus://DDBL?v45=1")
        Assert.IsType(Of DashboardGalleryUC)(g)
        Dim gal = g.Controls.OfType(Of velvatix.UI.Controls.velvatixGallery)().Single().GalleryControl1.Gallery
        Dim shown = gal.Groups.Cast(Of DevExpress.XtraBars.Ribbon.GalleryItemGroup)().ToDictionary(Function(x) x.Caption, Function(x) String.Join(",", x.Items.Cast(Of DevExpress.XtraBars.Ribbon.GalleryItem)().Select(Function(i) i.Caption)))
        Assert.Equal("0001", shown("Finance"))
        Assert.Equal("0002", shown("Logistics"))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Try
            Directory.Delete(Folder, True)
        Catch ex As IOException
        End Try
    End Sub
End Class
