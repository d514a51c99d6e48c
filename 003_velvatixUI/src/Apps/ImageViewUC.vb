' A user control that shows the resource list returned by RESInfoList in a carousel view, and
' handles toolbar commands to upload, delete, suspend, refresh and configure those resources. The
' constructor builds the carousel and reads the list. The Load handler binds the list and restores
' the saved layout. RefreshUCPart re-reads and rebinds the list. Upload and Delete choose
' shape-file or image handling by the .shp or .dbf extension, then invalidate the RESInfoList
' cache before refreshing. The grid layout is saved to and restored from an XML file keyed by the
' "ResourceList" code.
Imports velvatix
Imports velvatix.BO
Imports velvatix.BO.Apps
Imports velvatix.Helper
Imports velvatix.UI.Controls
Imports velvatix.UI.Extensions

Namespace Apps
Public Class ImageViewUC
    Inherits UCBase


#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' Returns a constant, so every instance of this control reports the same id.
    ''' </summary>
    Public Overrides Function GetIdValue() As Object
        Return "ImageView"
    End Function
#End Region

    Public Overrides ReadOnly Property PartTitle As String
        Get
            Return ResStr("All pictures")
        End Get
    End Property

#Region "Properties and Methods"


    Dim _explorer As velvatixCarouselView

#End Region
    Dim _imgList As List(Of RESInfo)

    Public Sub New(ByVal Args As velvatixCmdArgs)
        MyBase.New()

        SecurityKey = GetType(RES).ToString

        InitializeComponent()
        ' The list is read here but only bound to the carousel in the Load handler.
        _imgList = RESInfoList.GetRESInfoList.ToList

        _explorer = New velvatixCarouselView
        Me.Controls.Add(_explorer)
        _explorer.Dock = DockStyle.Fill
        _explorer.BorderStyle = System.Windows.Forms.BorderStyle.None
        ' Only these three fields of each RESInfo are shown in the carousel.
        _explorer._visibleColumns = New List(Of String)
        _explorer._visibleColumns.Add("Code")
        _explorer._visibleColumns.Add("ResImage")
        _explorer._visibleColumns.Add("ResourceType")
        _explorer.View1.Appearance.FieldValue.BackColor = Nothing
        _explorer._selectCommand = String.Empty
        _explorer._doubleClickCommand = "phoebus://uploading"

        _args = Args

    End Sub

    Private _currentGroups As New List(Of String)

    Private Sub PictureGalleryUC_Load(sender As Object, e As System.EventArgs) Handles Me.Load
        ' Any exception from binding or restoring the layout is caught and not reported, so the
        ' control still loads with whatever state it had reached.
        Try
            _explorer.DataSource = _imgList
            RestoreLayout()
        Catch ex As Exception

        End Try
    End Sub

    Public Overrides Sub RefreshUCPart()
        MyBase.RefreshUCPart()
        Try
            ' Commands in this class invalidate the RESInfoList cache before calling this, so this
            ' read reflects their uploads, deletions or suspensions.
            _imgList = RESInfoList.GetRESInfoList.ToList
            _explorer.DataSource = _imgList
        Catch ex As Exception
            SendMsg(ex)
        End Try
    End Sub


#Region "Command's Handlers"

    Public Overrides Function MyActions() As System.Collections.Generic.List(Of DevExpress.XtraBars.Docking2010.Views.WindowsUI.DocumentAction)
        Dim lst = MyBase.MyActions()
        ' Each action is inserted at index 0, so the final order is Upload, Delete, Refresh, then
        ' the base actions.
        lst.Insert(0, NewDocumentAction("Refresh", "-", "", 32))
        lst.Insert(0, NewDocumentAction("Delete", "-", "", 32))
        lst.Insert(0, NewDocumentAction("Upload", "-", "", 32))

        Return lst
    End Function

    Public Overrides Function MyContentContainerActions() As System.Collections.Generic.List(Of DevExpress.XtraBars.Docking2010.Views.WindowsUI.DelegateAction)
        Dim lst = New List(Of DevExpress.XtraBars.Docking2010.Views.WindowsUI.DelegateAction)
        ' Adds one context action on the bottom edge, which arrives in RouteCommand as "Setup".
        lst.Add(NewDelegateAction(DevExpress.XtraBars.Docking2010.Views.WindowsUI.ActionEdge.Bottom, DevExpress.XtraBars.Docking2010.Views.WindowsUI.ActionType.Context, "Setup", String.Empty, "page/parameters", 32))

        Return lst
    End Function

    Protected Overrides Function CanExcecute(cmd As String) As Boolean
        ' Group and Lock act on the selection, so they are disabled when no row is selected; every
        ' other command defers to the base class.
        If cmd = "Group" OrElse cmd = "Lock" Then
            If _explorer.View1.GetSelectedRows.Count = 0 Then Return False
            Return MyBase.CanExcecute(cmd)
        End If
        Return MyBase.CanExcecute(cmd)
    End Function


    Private Sub UploadOneImage(ByVal fname As String)
        Try
            ' The Using block releases the file once the upload is done; a file that cannot be
            ' loaded as an image is logged and skipped, and the upload loop moves on.
            Using img As Image = Image.FromFile(fname)
                If img IsNot Nothing Then
                    ResourceRepository.UploadImage(fname.ShortFileName, img)
                End If
            End Using
        Catch ex As Exception
            TextLogger.Log("File {0} is not an image file, suppoted by Phoebus", fname)
        End Try
    End Sub

    Private Sub UploadOneMapFile(ByVal fname As String)
        Try
            ' Map files are sent as raw bytes under FileName, while images are sent under
            ' ShortFileName.
            Dim bf As Byte() = My.Computer.FileSystem.ReadAllBytes(fname)
            ShapeRepository.UploadShape(fname.FileName, bf)
        Catch ex As Exception
            TextLogger.Log("Error upload file {0}", fname)
        End Try
    End Sub

    Protected Overrides Sub RouteCommand(cmd As String)
        Try
            Select Case cmd
                Case "Upload"
                    Dim arr = FileName.AskUploadFileNames("Select file name(s) for uploading")
                    If arr.Count > 0 Then
                        For Each fname In arr
                            ' The extension test ignores case, so "roads.SHP" goes to
                            ' UploadOneMapFile, while "logo.png" and any other extension go to
                            ' UploadOneImage.
                            If fname.EndsWith(".shp", StringComparison.OrdinalIgnoreCase) OrElse fname.EndsWith(".dbf", StringComparison.OrdinalIgnoreCase) Then
                                UploadOneMapFile(fname)
                            Else
                                UploadOneImage(fname)
                            End If
                        Next
                        ' The cache is invalidated once, after all chosen files have been handled,
                        ' and the view is then refreshed.
                        RESInfoList.InvalidateCache()
                        RefreshUCPart()
                    End If
                    Return

                Case "Delete"
                    Dim lst = _explorer.View1.GetSelectedDataItems(Of RESInfo)()
                    If lst.Count > 0 Then
                        For Each img In lst
                            ' The resource's Code is used as a file name, and its extension picks
                            ' the repository, in the same way as for Upload.
                            If img.Code.EndsWith(".shp", StringComparison.OrdinalIgnoreCase) OrElse img.Code.EndsWith(".dbf", StringComparison.OrdinalIgnoreCase) Then
                                ShapeRepository.DeleteShape(img.Code)
                            Else
                                RES.DeleteRES(img.ResourceType, img.Code)
                                ' Image resources are also removed from the local folder, so no
                                ' local copy of a deleted image is kept.
                                FileRepository.RemoveImageFromLocalFolder(img.Code)
                            End If
                        Next
                        RESInfoList.InvalidateCache()
                        RefreshUCPart()
                    End If
                    Return

                Case "Setup"
                    If _explorer IsNot Nothing Then
                        With _explorer
                            PropertiesDialog.ShowPropertiesOf(.View1, "Properties")
                        End With
                    End If
                Case "Lock"
                    Dim lst = _explorer.View1.GetSelectedDataItems(Of RESInfo)()
                    For Each ch In lst
                        Dim img = RES.GetRES(ch.ResourceType, ch.Code)
                        img.Suspend = "S"
                        ' The suspend flag is saved only when the object reports it is savable,
                        ' and the message is sent only after it is saved.
                        If img.IsSavable Then
                            img.Save()
                            SendMsg("Resource {0} has been suspended", img.UploadFrom)
                        End If
                    Next
                    ' The view is refreshed whenever rows were selected, even if none of them
                    ' could be saved.
                    If lst.Count > 0 Then RefreshUCPart()

                Case "Refresh"
                    ' Refresh clears the SatResourceProxy cache as well as the list cache before
                    ' reloading.
                    SatResourceProxy.InvalidateCache()
                    RESInfoList.InvalidateCache()
                    RefreshUCPart()

                Case Else
                    MyBase.RouteCommand(cmd)
            End Select

        Catch ex As Exception
            ' An exception partway through a loop stops the remaining items and skips that
            ' command's cache invalidation and refresh; the error is reported through SendMsg.
            SendMsg(ex)
        End Try
    End Sub

#End Region


    Protected Overrides ReadOnly Property GetLayoutCode() As String
        Get
            Return "ResourceList"
        End Get
    End Property

    Public Overrides Sub SaveLayout()
        ' The layout file path comes from GetLayoutCode, so SaveLayout and RestoreLayout share the
        ' same file.
        _explorer.View1.SaveLayoutToXml(FileRepository.FullLayoutFileName(GetLayoutCode))
    End Sub

    Protected Overrides Sub RestoreLayout()
        _explorer.View1.RestoreLayoutFromXml(FileRepository.FullLayoutFileName(GetLayoutCode))
    End Sub

    Public Overrides Sub OnNavigatedTo(args As DevExpress.XtraBars.Docking2010.Views.WindowsUI.INavigationArgs)

    End Sub

    Public Overrides Sub OnShow()

    End Sub
End Class
End Namespace
