' Shows the DevExpress skin gallery so the user can pick an application skin, and adds a
' navigation action that opens a property editor on that gallery. The load handler fills
' GalleryControl1 through SkinHelper and then sets its display options. The action built in
' MyContentContainerActions calls RouteCommand("Setup"), which passes the gallery object to
' PropertiesDialog.
Imports DevExpress.XtraBars.Docking2010.Views.WindowsUI
Imports velvatix.Helper

Namespace Apps
Public Class SkinUC

    Public Overrides Function KeepUC() As Boolean
        Return True
    End Function

    Public Overrides ReadOnly Property PartTitle As String
        Get
            Return SatResourceProxy.ResStr("Skin settings")
        End Get
    End Property

    Public Sub New(ByVal Args As velvatix.Helper.velvatixCmdArgs)

        ' This call is required by the designer.
        InitializeComponent()
        _args = Args
    End Sub

    Private Sub SkinUC_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' InitSkinGallery fills the gallery with the available skins, and the settings that follow
        ' then adjust how those items are displayed.
        DevExpress.XtraBars.Helpers.SkinHelper.InitSkinGallery(GalleryControl1, True, True)
        GalleryControl1.Gallery.ShowGroupCaption = True

        GalleryControl1.Gallery.UseMaxImageSize = True
        GalleryControl1.Gallery.ShowScrollBar = DevExpress.XtraBars.Ribbon.Gallery.ShowScrollBar.Show
        GalleryControl1.Gallery.ImageSize = New Size(32, 32)
        GalleryControl1.Gallery.AllowFilter = False

    End Sub

    Public Overrides Function MyContentContainerActions() As System.Collections.Generic.List(Of DevExpress.XtraBars.Docking2010.Views.WindowsUI.DelegateAction)
        ' The base actions are kept and the property action is appended after them. Its condition
        ' always returns True, so the action is always enabled.
        Dim actions As List(Of DelegateAction) = MyBase.MyContentContainerActions()
        Dim p As DelegateAction = New DelegateAction(Function() True, _
         Sub()
             RouteCommand("Setup")
         End Sub)

        p.Caption = SatResourceProxy.ResStr("Property")
        p.Image = Localization.ResImg_DX_Gray("edit/customization", 32)
        p.Edge = ActionEdge.Left
        p.Type = ActionType.Navigation
        actions.Add(p)
        Return actions
    End Function

    Protected Overrides Sub RouteCommand(cmd As String)
        Try
            Select Case cmd
                Case "Setup"
                    ' Other commands fall through to the base class. Exceptions, including any
                    ' thrown by the dialog, are shown through SendMsg.
                    Dim o As Object = GalleryControl1.Gallery
                    PropertiesDialog.ShowPropertiesOf(o, "Properties")
                Case Else
                    MyBase.RouteCommand(cmd)
            End Select
        Catch ex As Exception
            SendMsg(ex)
        End Try
    End Sub


End Class
End Namespace
