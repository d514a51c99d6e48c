' Stand-in for DevExpress.XtraBars.Ribbon.GalleryControl (part added by the apps helper): showing items filled after initialisation.
Namespace DevExpress.XtraBars.Ribbon
    Partial Public Class GalleryControl
        ''' <summary>Items added after EndInit (e.g. SkinHelper.InitSkinGallery in a part's Load) show when the gallery is shown.</summary>
        Protected Overrides Sub OnVisibleChanged(e As EventArgs)
            If Visible Then RebuildItems()
            MyBase.OnVisibleChanged(e)
        End Sub
    End Class
End Namespace
