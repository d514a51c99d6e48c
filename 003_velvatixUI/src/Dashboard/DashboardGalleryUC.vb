' Shows the active dashboards as a gallery of 256 by 128 thumbnails that fills the control, and
' runs the commands that act on the selected ones. Items come from DDBInfoList on load and on
' every refresh, and the visible group captions held in _currentGroups are passed to the gallery
' with them. Delete, Lock and MoveToGroup load each selected dashboard through DDB.GetDDB for the
' current BE code, change or delete it, and then refresh the gallery. Gallery settings and visible
' groups are saved as one XML layout under the code DashboardList, and that layout is restored on
' load before the items are filled.
Imports velvatix.UI.Controls
Imports velvatix.BO.Gadget
Imports velvatix.BO
Imports velvatix.Helper
Namespace Dashboard
Public Class DashboardGalleryUC : Inherits velvatix.UI.UCBase
    Private WithEvents _gallery As velvatixGallery

    ''' <summary>
    ''' The same id string is passed to the velvatixGallery constructor in New.
    ''' </summary>
    Public Overloads Overrides Function GetIdValue() As Object
        Return "DashboardView"
    End Function

    Public Overrides ReadOnly Property PartTitle As String
        Get
            Return velvatix.Helper.SatResourceProxy.ResStr("All Dashboard")
        End Get
    End Property

    Public Sub New(ByVal Args As Helper.velvatixCmdArgs)

        Me.SecurityKey = GetType(velvatix.BO.Gadget.DDB).ToString
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        _gallery = New velvatixGallery(Me.GetIdValue())
        Me.Controls.Add(_gallery)
        _gallery.Dock = DockStyle.Fill
        _gallery.BorderStyle = BorderStyle.None
        ' Command string issued on double-click; the [DdbPage] token is not filled in anywhere in
        ' this class.
        _gallery._doubleClickCommand = "phoebus://DDB?id=[DdbPage]"
        _gallery._imgWidth = 256
        _gallery._imgHeight = 128
        ' Item descriptions are near-aligned in 15 pt Segoe UI, in the Warning skin color normally
        ' and in HighLight on hover.
        _gallery.GalleryControl1.Gallery.Appearance.ItemDescriptionAppearance.Normal.ForeColor = SkinHelper.GetCommonSkinColor("Warning")
        _gallery.GalleryControl1.Gallery.Appearance.ItemDescriptionAppearance.Normal.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Near
        _gallery.GalleryControl1.Gallery.Appearance.ItemDescriptionAppearance.Normal.Font = New Drawing.Font("Segoe UI", 15)

        _gallery.GalleryControl1.Gallery.Appearance.ItemDescriptionAppearance.Hovered.ForeColor = SkinHelper.GetCommonSkinColor("HighLight")
        _gallery.GalleryControl1.Gallery.Appearance.ItemDescriptionAppearance.Hovered.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Near
        _gallery.GalleryControl1.Gallery.Appearance.ItemDescriptionAppearance.Hovered.Font = New Drawing.Font("Segoe UI", 15)

        ' Captions are far-aligned in both states, so they sit opposite the descriptions.
        _gallery.GalleryControl1.Gallery.Appearance.ItemCaptionAppearance.Normal.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
        _gallery.GalleryControl1.Gallery.Appearance.ItemCaptionAppearance.Hovered.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far

        ' Places each thumbnail below the item's texts.
        _gallery.GalleryControl1.Gallery.ItemImageLocation = DevExpress.Utils.Locations.Bottom
        _Args = Args
    End Sub

    Private Sub DashboardGalleryUC_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            Dim lstdata As New List(Of velvatix.BO.IGalleryItem)
            ' Each entry is late-bound and becomes an IGalleryItem only when it is added, so an
            ' entry that is not one throws here and ends up in the Catch.
            For Each layout As Object In DDBInfoList.GetActiveDDBInfoList
                lstdata.Add(layout)
            Next
            ' The layout is restored before UpdateItems, so the group list read back from the
            ' stored layout is the one applied to the first fill.
            Me.RestoreLayout()
            Me._gallery.UpdateItems(lstdata, _currentGroups)
        Catch ex As Exception
            SendMsg(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Visible group captions, shared by load, refresh, the layout save and restore, and
    ''' navigation.
    ''' </summary>
    Private _currentGroups As New List(Of String)
    ''' <summary>
    ''' Fills the gallery the same way Load does but skips RestoreLayout, so it uses whatever
    ''' _currentGroups holds in memory.
    ''' </summary>
    Public Overrides Sub RefreshUCPart()
        MyBase.RefreshUCPart()
        Try
            Dim lstdata As New List(Of velvatix.BO.IGalleryItem)
            For Each layout As Object In DDBInfoList.GetActiveDDBInfoList
                lstdata.Add(layout)
            Next
            Me._gallery.UpdateItems(lstdata, _currentGroups)
        Catch ex As Exception
            SendMsg(ex)
        End Try

    End Sub
    Public Overrides Function MyActions() As List(Of DevExpress.XtraBars.Docking2010.Views.WindowsUI.DocumentAction)
        Dim acts = MyBase.MyActions
        ' Refresh is inserted at index 0, so it comes before every action the base class supplies.
        acts.Insert(0, NewDocumentAction("Refresh", "-", "", 32))
        Return acts
    End Function

    Public Overrides Function MyContentContainerActions() As List(Of DevExpress.XtraBars.Docking2010.Views.WindowsUI.DelegateAction)
        Dim acts As New List(Of DevExpress.XtraBars.Docking2010.Views.WindowsUI.DelegateAction)
        ' Three actions sit on the bottom edge and two on the top; each caption is the command
        ' string that RouteCommand and CanExcecute switch on.
        acts.Add(NewDelegateAction(DevExpress.XtraBars.Docking2010.Views.WindowsUI.ActionEdge.Bottom, DevExpress.XtraBars.Docking2010.Views.WindowsUI.ActionType.Navigation, "Setup", String.Empty, "page/parameters", 32))
        acts.Add(NewDelegateAction(DevExpress.XtraBars.Docking2010.Views.WindowsUI.ActionEdge.Bottom, DevExpress.XtraBars.Docking2010.Views.WindowsUI.ActionType.Navigation, "Delete", String.Empty, "monoDelete", 32))
        acts.Add(NewDelegateAction(DevExpress.XtraBars.Docking2010.Views.WindowsUI.ActionEdge.Bottom, DevExpress.XtraBars.Docking2010.Views.WindowsUI.ActionType.Navigation, "Create", String.Empty, "monoCreate32", 32))
        acts.Add(NewDelegateAction(DevExpress.XtraBars.Docking2010.Views.WindowsUI.ActionEdge.Top, DevExpress.XtraBars.Docking2010.Views.WindowsUI.ActionType.Navigation, "Group", String.Empty, "page/DocumentMap", 32))
        acts.Add(NewDelegateAction(DevExpress.XtraBars.Docking2010.Views.WindowsUI.ActionEdge.Top, DevExpress.XtraBars.Docking2010.Views.WindowsUI.ActionType.Navigation, "Lock", String.Empty, "monoSuspend", 32))
        Return acts
    End Function

    Protected Overrides Function CanExcecute(cmd As String) As Boolean
        Select Case cmd
            Case "Delete", "Group", "Lock"
                ' With at least one item selected, these commands fall through to the base check.
                If _gallery.GetSelectedItems.Count = 0 Then Return False
            Case "Create"
                ' Create depends only on design mode and never consults the base check.
                Return Helper.Context.velvatixContext.DesignMode
        End Select
        Return MyBase.CanExcecute(cmd)
    End Function

    Protected Overrides Sub RouteCommand(ByVal cmd As String)
        Try
            Select Case cmd
                Case "Create"
                    SendCmd(New Helper.velvatixCmdArgs("DDB") With {._Action = cmd}, Nothing)
                Case "Delete"
                    Dim selectedIDs = _gallery.GetSelectedItems
                    If selectedIDs.Count > 0 Then
                        ' Deletion goes ahead only when the user answers OK; the prompt lists the
                        ' selected ids joined by commas.
                        If MsgBox.Confirm(SatResourceProxy.ResStr("Delete selected dashboards {0}?"), String.Join(",", selectedIDs.ToArray)) <> DialogResult.OK Then
                            Exit Sub
                        End If
                    End If
                    Dim n As Integer = 0
                    For Each g In selectedIDs
                        ' Each dashboard has its own Try, so one failure is reported and the rest
                        ' are still deleted. For example, with 3 selected and one throwing, n ends
                        ' at 2.
                        Try
                            Dim pageInfo = DDB.GetDDB(g, Helper.Context.velvatixContext.CurrentBECode)
                            pageInfo.DoDelete()
                            n = n + 1
                        Catch ex As Exception
                            SendMsg(ex)
                        End Try

                    Next
                    ' Skips the message and the refresh when nothing was deleted.
                    If n > 0 Then
                        SendMsg("{0} dashboard(s) has been deleted", n)
                        RefreshUCPart()
                    End If
                Case "Setup"
                    If Me._gallery IsNot Nothing Then
                        ' Opens a generic property editor on the inner gallery itself.
                        PropertiesDialog.ShowPropertiesOf(Me._gallery.GalleryControl1.Gallery, "Properties")
                    End If
                Case "Group"
                    Dim assignHomeGroupPage As New DDBGroupPart
                    ShowDialog(assignHomeGroupPage)
                Case "Lock"
                    ' Each selected dashboard is marked with Suspend "S".
                    For Each selectedItem In _gallery.GetSelectedItems
                        Dim pageInfo = DDB.GetDDB(selectedItem, Helper.Context.velvatixContext.CurrentBECode)
                        pageInfo.Suspend = "S"
                        ' Saving is skipped when the object is not savable, and the message is
                        ' sent only after it is saved.
                        If pageInfo.IsSavable Then
                            pageInfo.Save()
                            SendMsg("Dashboard {0} has been suspended", pageInfo.Description)
                        End If
                    Next
                    ' The selection is read again after the loop, and the gallery refreshes only
                    ' if it is still non-empty.
                    If _gallery.GetSelectedItems.Count > 0 Then RefreshUCPart()
                Case "Refresh"
                    ' The resource cache is cleared before the refresh, so resource strings are
                    ' looked up again.
                    SatResourceProxy.InvalidateCache() : RefreshUCPart()
                Case Else
                    MyBase.RouteCommand(cmd)
            End Select
        Catch ex As Exception
            SendMsg(ex)
        End Try
    End Sub

    Public Overrides Sub RunURLCommand(velvatixArgs As Helper.velvatixCmdArgs)
        Try
            Select Case velvatixArgs.ShortCut
                Case "MoveToGroup"
                    ' The target group name is the URL's default parameter and is applied to every
                    ' selected dashboard.
                    Dim newGroup = velvatixArgs.GetDefaultParameter
                    For Each selectedItem In _gallery.GetSelectedItems
                        Dim pageInfo = DDB.GetDDB(selectedItem, Helper.Context.velvatixContext.CurrentBECode)
                        pageInfo.Group = newGroup
                        If pageInfo.IsSavable Then
                            pageInfo.Save()
                            SendMsg("Dashboard {0} has been moved to new group {1}", pageInfo.Description, newGroup)
                        End If
                    Next
                    If _gallery.GetSelectedItems.Count > 0 Then RefreshUCPart()
                Case Else
                    MyBase.RunURLCommand(velvatixArgs)
            End Select
        Catch ep As Exception
            SendMsg(ep)
        End Try
    End Sub

#Region " Save/Restore Layout"
    Protected Overrides ReadOnly Property GetLayoutCode As String
        Get
            Return "DashboardList"
        End Get
    End Property
    Public Overrides Sub SaveLayout()
        Try
            Dim xMySetting = _gallery.SaveSettings
            ' Only groups whose Visible flag is set are kept, taken by caption.
            Me._currentGroups = (From itm As DevExpress.XtraBars.Ribbon.GalleryItemGroup In DirectCast(Me._gallery.GalleryControl1.Gallery, DevExpress.XtraBars.Ribbon.Gallery.BaseGallery).Groups
                                 Where itm.Visible Select itm.Caption).ToList()
            ' The captions become one string stored in the _currentGroups element, which
            ' RestoreLayout reads back.
            Dim str As String = spcExtensions.ConvertToParameter(Me._currentGroups, "", ",", "")
            xMySetting.SetElementValue("_currentGroups", str)
            Dim layouts As New LayoutRepository
            ' Gallery settings and groups are uploaded together as one XML text under
            ' GetLayoutCode.
            layouts.UploadLayout(Me.GetLayoutCode, xMySetting.ToString)
        Catch ex As Exception
            ' A failed save is only logged and is not shown to the user.
            TextLogger.Log(ex)
        End Try
    End Sub
    Protected Overrides Sub RestoreLayout()
        Try
            Dim layouts As New LayoutRepository
            Dim LayoutStr = layouts.GetLayout(GetLayoutCode)
            ' With no stored layout, the gallery settings and _currentGroups stay as they are.
            If (Not String.IsNullOrEmpty(LayoutStr)) Then
                Dim xMySetting = XElement.Parse(LayoutStr)
                Me._gallery.RestoreSettings(xMySetting)
                ' The stored value is split on commas or bars. For example, "Sales,Ops" gives two
                ' entries, and an empty value gives one empty entry.
                Me._currentGroups = CStr(StrUtilities.DNz(xMySetting...<_currentGroups>.Value, String.Empty)).Split(",|".ToCharArray).ToList
                If _currentGroups Is Nothing Then
                    _currentGroups = New System.Collections.Generic.List(Of String)
                End If
            End If
        Catch ex As Exception
            TextLogger.Log(ex)
        End Try
        ' These settings run after the Try whether or not a layout was found or parsed, so they
        ' override the same properties in restored settings.
        _gallery.GalleryControl1.Gallery.ItemImageLayout = DevExpress.Utils.Drawing.ImageLayoutMode.ZoomOutside
        ' Hover alignment is copied from the normal alignment, so text does not shift when the
        ' pointer moves over an item.
        _gallery.GalleryControl1.Gallery.Appearance.ItemCaptionAppearance.Hovered.TextOptions.HAlignment = _gallery.GalleryControl1.Gallery.Appearance.ItemCaptionAppearance.Normal.TextOptions.HAlignment
        _gallery.GalleryControl1.Gallery.Appearance.ItemDescriptionAppearance.Hovered.TextOptions.HAlignment = _gallery.GalleryControl1.Gallery.Appearance.ItemDescriptionAppearance.Normal.TextOptions.HAlignment
        _gallery.GalleryControl1.Gallery.AllowMarqueeSelection = False
        ' The caption appearances set in New are for the items' texts (page and description), so they are shown.
        _gallery.GalleryControl1.Gallery.ShowItemText = True
        _gallery.GalleryControl1.Gallery.CheckSelectedItemViaKeyboard = True
        ' Items are checked one at a time, and the keyboard can check the selected item.
        _gallery.GalleryControl1.Gallery.ItemCheckMode = DevExpress.XtraBars.Ribbon.Gallery.ItemCheckMode.SingleCheck
        _gallery.GalleryControl1.Gallery.Orientation = Orientation.Vertical
        _gallery.GalleryControl1.Gallery.ContentHorzAlignment = DevExpress.Utils.HorzAlignment.Near

    End Sub
#End Region

    Public Overrides Sub OnNavigatedTo(ByVal args As DevExpress.XtraBars.Docking2010.Views.WindowsUI.INavigationArgs)
        Try
            MyBase.OnNavigatedTo(args)
            ' Thumbnails are reloaded with the current group list each time the view is navigated
            ' to; errors here are logged rather than shown.
            _gallery.ReloadThumbnails(_currentGroups)

        Catch ep As Exception
            TextLogger.Log(ep)
        End Try
    End Sub

    Public Overrides Sub OnShow()

    End Sub
End Class
End Namespace
