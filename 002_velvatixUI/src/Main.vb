' Main window of a help-file viewer that binds the topics of a chosen help file to a grid and
' publishes updates. At construction it registers itself and concrete services with the shared
' service registries, then starts with an empty grid. Ribbon clicks are routed by button name. The
' open command stores a HelpReader in _helpReader, and the refresh and publish commands act on
' that reader only after a file has been opened. Because the form registers itself as the alert
' service, messages go to the status caption and errors are shown in a message box.
Imports System.IO
Imports velvatix.BO.Auth
Imports velvatix.BO.Periods
Imports DevExpress.XtraGrid.Views.Grid
Imports velvatix.Helper
Imports velvatix.Helper.UIServices

Public Class Main
    Implements IAlertService
    Sub New()
        InitializeComponent()
        ' Services are registered before anything else on the form can call the shared registries.
        RegisterServices()
        ' Binding an empty list makes the status read "RECORDS : 0" until a file is opened.
        gridControl.DataSource = New List(Of Topic)
        bsiRecordsCount.Caption = "RECORDS : " & CType(gridControl.DataSource, List(Of Topic)).Count
    End Sub

    Private Sub RegisterServices()
        AlertService.RegisterUIService(Me)
        FileUploadService.RegisterUIService(New WinFormFileUploader)
        AzureServices.AzureBlobUploadService.RegisterUIService(New BO.Azure.AzureStorage)
        AzureServices.AzureTemplateService.RegisterUIService(New BO.Azure.CloudTemplateService)
        AzureServices.AzureFormStorageService.RegisterUIService(New BO.Azure.CloudFormStorageService)
        AzureServices.AzureLayoutService.RegisterUIService(New BO.Azure.CloudLayoutService)
        DataServices.FileStorageService.RegisterService(New BO.Azure.BlobService(String.Empty, "HelpTopics"))
        UIServices.WaitingPanelService.RegisterUIService(New WaitingPanelService)
    End Sub

    Private _helpReader As HelpReader = Nothing
    ''' <summary>
    ''' Takes the button from the clicked link first and falls back to e.Item; clicks on items that
    ''' are not BarButtonItems are ignored.
    ''' </summary>
    Private Sub RibbonControl_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles ribbonControl.ItemClick
        If e IsNot Nothing AndAlso e.Link IsNot Nothing Then
            Dim btn As DevExpress.XtraBars.BarButtonItem = TryCast(e.Link.Item, DevExpress.XtraBars.BarButtonItem)
            If btn IsNot Nothing Then
                RouteCommand(btn.Name)
            Else
                btn = TryCast(e.Item, DevExpress.XtraBars.BarButtonItem)
                If btn IsNot Nothing Then
                    RouteCommand(btn.Name)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Matches on control names, so each button needs a distinct Name to reach its own case.
    ''' </summary>
    Private Sub RouteCommand(ByVal cmd As String)
        Try
            Select Case cmd
                Case btnOpen.Name
                    Dim fn As String = FileUploadService.AskImportFileName("Help file (*.hmxz)", "*.hmxz", "Select a help writer file", "")
                    ' A null or empty name, such as a cancelled dialog, leaves the current reader
                    ' and grid unchanged.
                    If Not String.IsNullOrEmpty(fn) Then
                        _helpReader = New HelpReader(fn)
                        Dim ds = _helpReader.GetTopics
                        Me.gridControl.DataSource = ds
                        bsiRecordsCount.Caption = "RECORDS : " & ds.Count
                        ' Forces the view to rebuild its layout for the newly bound topic list.
                        Me.gridView.LayoutChanged()
                    End If
                Case btnRefresh.Name
                    If _helpReader IsNot Nothing Then
                        _helpReader.InvalidateCached()
                    End If
                Case btnPublishToAzure.Name
                    If _helpReader IsNot Nothing Then _helpReader.BroadCastLatestUpdateOfDocument()
                Case btnSendUpdate.Name
                    If _helpReader IsNot Nothing Then _helpReader.BroadCastLatestUpdateOfDocument()

            End Select


        Catch ex As Exception
            ' Main registered itself as the alert service, so this ends in ShowError below and
            ' shows a message box.
            UIServices.AlertService.ShowError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Replaces the record count in the status caption; String.Format throws if the format string
    ''' refers to more arguments than were passed.
    ''' </summary>
    Public Sub Alert(pFormatString As String, ParamArray params() As Object) Implements IAlertService.Alert
        bsiRecordsCount.Caption = String.Format(pFormatString, params)
    End Sub
    ''' <summary>
    ''' Writes to the same status caption as Alert.
    ''' </summary>
    Public Sub QuickAlert(pFormatString As String, ParamArray params() As Object) Implements IAlertService.QuickAlert
        bsiRecordsCount.Caption = String.Format(pFormatString, params)
    End Sub
    Public Sub ShowError(ex As Exception) Implements IAlertService.ShowError
        ' ex.ToString includes the exception type, message and stack trace.
        MessageBox.Show(ex.ToString, "Error")
    End Sub
End Class
