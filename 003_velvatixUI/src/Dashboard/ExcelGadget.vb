' Shows a spreadsheet report inside a dashboard gadget by turning a workbook into an HTML file and
' loading that file in an embedded browser. Loading and refreshing both call ReloadXls, which
' fills the workbook, rewrites its links, writes timestamped HTML and points the browser at it.
' Clicks on custom-scheme links are caught in the Navigating handler, which reads cell values or
' asks the user for a file and passes a command plus data to the dashboard. Zoom level and
' scroll-bar visibility are kept in the gadget's XML settings and applied again each time a
' document finishes loading.
Imports System.Windows.Forms
Imports velvatix.Helper

Namespace Dashboard
Partial Public Class ExcelGadget
    Inherits UCGadget

    ''' <summary>
    ''' Wanted scroll-bar visibility, applied after each page load; it is restored from settings and
    ''' defaults to True.
    ''' </summary>
    Friend _showScrollBars As Boolean = True

    ''' <summary>
    ''' An empty or whitespace id marks a new gadget and gets an id from a fresh GUID's hash code;
    ''' the control name is "G" followed by the id, so id "42" gives "G42".
    ''' </summary>
    Public Sub New(id As String)
        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        If String.IsNullOrWhiteSpace(id) Then
            _gadgetID = Guid.NewGuid.GetHashCode
            _isNew = True
        Else
            _gadgetID = id
            _isNew = False
        End If
        Me.Name = String.Format("G{0}", _gadgetID)
    End Sub

    ''' <summary>
    ''' The base class fills _settings first, so the child elements read here exist only after that
    ''' call; a missing element falls back to scroll bars on and 100 percent zoom.
    ''' </summary>
    Protected Overrides Sub RestoreSettingFromXML(ByVal xmlStr As String)
        MyBase.RestoreSettingFromXML(xmlStr)
        _showScrollBars = StrUtilities.Nz(_settings...<ShowScrollBar>.Value, True)
        _zoom = StrUtilities.Nz(_settings...<_zoom>.Value, 100)
    End Sub

    ''' <summary>
    ''' The browser's current ScrollBarsEnabled is what gets saved, not the _showScrollBars field.
    ''' </summary>
    Protected Overrides Function SaveSettingsToXML() As XElement
        Dim theXElement = MyBase.SaveSettingsToXML()
        theXElement.SetElementValue("ShowScrollBar", WebBrowser1.ScrollBarsEnabled)
        theXElement.SetElementValue("_zoom", _zoom)
        Return theXElement
    End Function

    ''' <summary>
    ''' Settings are read from storage only when none are loaded yet, so a gadget restored from XML
    ''' keeps those values; any error is logged and reported, and the cursor is reset either way.
    ''' </summary>
    Public Overrides Sub LoadGadget()
        Try
            Me.Cursor = Cursors.WaitCursor
            If _settings Is Nothing Then
                ReadGadgetSettingFromRFMSC(Me.GadgetID)
            End If
            ReloadXls()
            Me.GadgetRootPanel.BorderStyle = Me._borderStyle
        Catch ex As Exception
            TextLogger.Log(ex)
            SendMsg(ex)
        End Try
        Me.Cursor = Cursors.Arrow
    End Sub

    'Refresh Gadget is just reload!!!
    Public Overrides Sub RefreshGadget()
        Try
            Me.Cursor = Cursors.WaitCursor
            MyBase.RefreshGadget()
            ReloadXls()
        Catch ex As Exception
            TextLogger.Log(ex)
            SendMsg(ex)
        End Try
        Me.Cursor = Cursors.Arrow
    End Sub

    ''' <summary>
    ''' When Run leaves _xls as Nothing, the browser keeps the page it already shows.
    ''' </summary>
    Private Sub ReloadXls()
        Run()
        If _xls Is Nothing Then Return

        ' Formulas and navigation tags must become hyperlinks in the workbook before rendering, or
        ' the page has no lanletec links for Navigating to catch.
        BO.FlexelReporter.ConvertXLBFormular2Hyperlink(_xls, "lanletec://ANALYSERUI")
        BO.FlexelReporter.ConvertNavigationTag2Hyperlink(_xls)

        ' The same template name is used to build the HTML and to name the output file.
        Dim theTemplate = MyTemplate()

        Dim theXls2Htm As New velvatix.BO.Xls2Htm(_xls, theTemplate)
        ' Only the gadget's DataRange is turned into HTML.
        Dim htmStr = theXls2Htm.BuildHtmlForm(Me.DataRange)

        '- replace all images from tag <img src='somedir\mydir\..\Images
        htmStr = System.Text.RegularExpressions.Regex.Replace(htmStr, "\<img src\=\'[^\s]+\/Images\/", "<img src='Images/")
        '- replace all link
        htmStr = System.Text.RegularExpressions.Regex.Replace(htmStr, "link://", "\\")

        If Not (Helper.Context.velvatixContext.DebugMode OrElse Helper.Context.velvatixContext.DesignMode) Then
            ' Outside debug and design mode, the last quoted attribute value of each tag that
            ' directly wraps an lanletec link becomes "Lanletec Link", so the raw command text is
            ' not displayed.
            htmStr = System.Text.RegularExpressions.Regex.Replace(htmStr, "\""[^\""]+\""(?=>\<a href\=\""lanletec:)", """Lanletec Link""")
        End If

        ' The file name comes from the template plus the display range, with a timestamp added by
        ' the repository call.
        Dim velvatixReports_Html = velvatix.BO.FlexcelRepository.GetReportHtmFileNameWithTimeStamp(theTemplate + _displayRange)

        My.Computer.FileSystem.WriteAllText(velvatixReports_Html, htmStr, False)
        ' When the table view overlay is needed it receives the same HTML; its link callback
        ' builds Navigating arguments so clicks go through the same handler as browser links.
        If Global.velvatix.UI.Controls.XlsHtmlTableView.Needed Then Global.velvatix.UI.Controls.XlsHtmlTableView.ShowOver(WebBrowser1, htmStr, Sub(u) WebBrowser1_Navigated(WebBrowser1, New WebBrowserNavigatingEventArgs(u, "")))
        ' Setting Url starts navigation to a file URI, which the Navigating handler lets through.
        WebBrowser1.Url = New Uri(velvatixReports_Html)
    End Sub

    ''' <summary>
    ''' Zoom is applied only after the document exists, because the browser has no page to scale
    ''' before this event.
    ''' </summary>
    Private Sub WebBrowser1_DocumentCompleted(sender As Object, e As WebBrowserDocumentCompletedEventArgs) Handles WebBrowser1.DocumentCompleted
        Zoom(_zoom)
        'Refresh first time to apply _zoom
        Me.WebBrowser1.ScrollBarsEnabled = True
        Me.WebBrowser1.ScrollBarsEnabled = _showScrollBars
    End Sub

    ''' <summary>
    ''' Only lanletec and me links run commands; about: pages and file URIs load normally, and any
    ''' other link is cancelled and, if it is http, https or mailto, opened outside the gadget.
    ''' </summary>
    Private Sub WebBrowser1_Navigated(sender As Object, e As WebBrowserNavigatingEventArgs) Handles WebBrowser1.Navigating
        Dim hlink As Uri = e.Url

        If hlink.Scheme.Equals("lanletec", StringComparison.OrdinalIgnoreCase) Then
            e.Cancel = True
            'Send message to Main form
            Dim LanletecCommand As String = hlink.Host
            Dim arg As String = String.Empty
            If hlink.ToString.Contains("?") Then arg = System.Text.RegularExpressions.Regex.Replace(hlink.ToString, "^[^\=]*\=|\&$", String.Empty)

            ' Compressed arguments skip URL decoding so their encoded content is left unchanged.
            If Not Helper.Compressor.IsCompressedString(arg) Then
                arg = System.Web.HttpUtility.UrlDecode(arg)
            End If

            'Retrieve parameter from XL here
            Dim boxVariables = jalratoExtensions.GetBoxedVariables(arg, False)
            If boxVariables.Count > 0 Then
                Dim xlReader = New BO.ExcelReader(_xls)
                Dim xlParameters = xlReader.ReadToDictionary(boxVariables)
                arg = jalratoExtensions.DecorateWithDictionary(arg, xlParameters, False, "")
            End If

            Dim ParaDic As Dictionary(Of String, String) = jalratoExtensions.SplitToParaDic(arg, True)

            Dim theDataTable As DataTable = Nothing
            Try
                ' Each branch only prepares theDataTable; all but master-detail fall through to
                ' the single RunURLCommand call below.
                If jalratoExtensions.MatchesRegExp(LanletecCommand, "^action\.[A-z]+$", True) Then

                    ' The "action." prefix is dropped and the rest runs as a gadget command, after
                    ' which the dashboard still receives the full command with no table.
                    RouteCommand(System.Text.RegularExpressions.Regex.Replace(LanletecCommand, "^action\.", String.Empty, System.Text.RegularExpressions.RegexOptions.IgnoreCase))

                ElseIf jalratoExtensions.MatchesRegExp(LanletecCommand, "^ji$|^arji$|^mi$|^mail$|^sms$", True) Then

                    If ParaDic.ContainsKey("range") Then
                        theDataTable = ReadData(ParaDic("range"), False)
                    Else
                        theDataTable = ReadData(jalratoExtensions.DefaultValue(ParaDic), False)
                    End If

                ElseIf jalratoExtensions.MatchesRegExp(LanletecCommand, "^poi$|^soi$|^prhi$|^rqhi$|^adhi$", True) Then

                    ' Master-detail commands send their own data set, so they return before the
                    ' shared call below.
                    RunImportMasterDetail(LanletecCommand, arg, ParaDic)
                    Return

                ElseIf jalratoExtensions.MatchesRegExp(LanletecCommand, "^epi$", True) Then
                    If ParaDic.ContainsKey("range") Then
                        theDataTable = ReadData(ParaDic("range"), False)
                    Else
                        If ParaDic.ContainsKey("file") Then
                            ' The link's host and argument are stored in fields before the file
                            ' dialog opens.
                            theHost = hlink.Host
                            theArg = arg
                            Using theDB As New AskDataSource
                                ' If the dialog is cancelled or returns neither a file nor a
                                ' table, theDataTable stays Nothing and the command is still sent.
                                If theDB.ShowDialog() = DialogResult.OK Then
                                    If Not String.IsNullOrEmpty(theDB._fileName) Then
                                        Dim theFileName As String = theDB._fileName
                                        Me.Cursor = Cursors.WaitCursor
                                        ' Excel files are read through their mapping ranges; any
                                        ' other file is read as XML with a schema, every column
                                        ' mapped as an attribute, and the table named after the
                                        ' link's default value.
                                        If jalratoExtensions.MatchesRegExp(theFileName, "xls$|xlsx$", True) Then
                                            Dim theWb As New BO.ExcelReader(theFileName)
                                            SendMsg(SatResourceProxy.ResStr("ImportingFromFile"))
                                            theDataTable = theWb.ReadMappingRanges("")
                                        Else
                                            theDataTable = New DataTable(jalratoExtensions.DefaultValue(ParaDic))
                                            theDataTable.ReadXmlSchema(theFileName)
                                            For Each acol As DataColumn In theDataTable.Columns
                                                acol.ColumnMapping = MappingType.Attribute
                                            Next
                                            theDataTable.ReadXml(theFileName)
                                        End If
                                    ElseIf theDB._dt IsNot Nothing Then
                                        SendMsg(SatResourceProxy.ResStr("ImportingFromClipboard"))
                                        theDataTable = theDB._dt
                                    End If
                                End If
                            End Using
                        Else
                            theDataTable = ReadData(jalratoExtensions.DefaultValue(ParaDic), False)
                        End If
                    End If
                ElseIf jalratoExtensions.MatchesRegExp(LanletecCommand, "^import$|^transferin$", True) Then
                    If ParaDic.ContainsKey("range") Then
                        theDataTable = ReadData(ParaDic("range"), False)
                    Else
                        If ParaDic.ContainsKey("file") Then
                            Using theDB As New AskDataSource
                                If theDB.ShowDialog() = DialogResult.OK Then
                                    If Not String.IsNullOrEmpty(theDB._fileName) Then
                                        Dim theFileName As String = theDB._fileName
                                        Me.Cursor = Cursors.WaitCursor
                                        If jalratoExtensions.MatchesRegExp(theFileName, "xls$|xlsx$", True) Then
                                            Dim theWb As New BO.ExcelReader(theFileName)
                                            SendMsg(SatResourceProxy.ResStr("ImportingFromFile"))
                                            theDataTable = theWb.ReadMappingRanges("")
                                        Else
                                            theDataTable = New DataTable(jalratoExtensions.DefaultValue(ParaDic))
                                            theDataTable.ReadXmlSchema(theFileName)
                                            For Each acol As DataColumn In theDataTable.Columns
                                                acol.ColumnMapping = MappingType.Attribute
                                            Next
                                            theDataTable.ReadXml(theFileName)
                                        End If
                                    ElseIf theDB._dt IsNot Nothing Then
                                        SendMsg(SatResourceProxy.ResStr("ImportingFromClipboard"))
                                        theDataTable = theDB._dt
                                    End If
                                End If
                            End Using
                        Else
                            theDataTable = ReadData(jalratoExtensions.DefaultValue(ParaDic), False)
                        End If
                    End If
                ElseIf jalratoExtensions.MatchesRegExp(LanletecCommand, "^runcmd$", True) Then
                    ' runcmd sends a table only when a range is given, and names it after that
                    ' range so the receiver can tell which range it came from.
                    If ParaDic.ContainsKey("range") Then
                        theDataTable = ReadData(ParaDic("range"), False)
                        theDataTable.TableName = ParaDic("range")
                    End If
                End If
                MyDashboard.RunURLCommand(LanletecCommand, arg, String.Empty, theDataTable)
            Catch ex As Exception
                MsgBox.ShowError(ex)
            End Try
            ' The cursor is reset after success or a shown error, since the file branches set a
            ' wait cursor.
            Me.Cursor = Cursors.Arrow

        ElseIf hlink.Scheme = "me" Then
            e.Cancel = True
            RouteCommand(hlink.Host)
        ElseIf hlink.Scheme = "about" Then
            ' Navigation is not cancelled, so about: pages such as a blank page still load.
            Return
        ElseIf jalratoExtensions.MatchesRegExp(hlink.AbsoluteUri, "vendor\-site\.example|product\-site\.example", True) Then
            If IsWebLink(hlink) Then Process_Launcher.Process_Start(hlink.AbsoluteUri)
            e.Cancel = True
        ElseIf Not hlink.IsFile Then
            If IsWebLink(hlink) Then Process_Launcher.Process_Start(hlink.AbsoluteUri)
            e.Cancel = True
        End If
    End Sub

    ''' <summary>
    ''' Only http, https and mailto links are handed to the system launcher; other schemes are
    ''' dropped after cancelling.
    ''' </summary>
    Private Shared Function IsWebLink(ByVal link As Uri) As Boolean
        Return link.Scheme = Uri.UriSchemeHttp OrElse link.Scheme = Uri.UriSchemeHttps OrElse link.Scheme = Uri.UriSchemeMailto
    End Function

    ''' <summary>
    ''' The header range comes from the "header" key or the default value; a "detail" key is
    ''' required and its absence stops the import with a business-rule message.
    ''' </summary>
    Private Sub RunImportMasterDetail(ByVal LanletecCommand As String, ByVal arg As String, ByVal dic As Dictionary(Of String, String))
        Dim theHeader As DataTable = Nothing
        If dic.ContainsKey("header") Then
            theHeader = ReadData(dic("header"), False)
        Else
            theHeader = ReadData(jalratoExtensions.DefaultValue(dic), False)
        End If

        Dim theDetail As DataTable = Nothing
        If dic.ContainsKey("detail") Then
            theDetail = ReadData(dic("detail"), False)
        Else
            ExceptionThower.BusinessRuleStop("Master detail importing need range 'detail' to be defined")
        End If

        Dim theDic As New BO.MasterDetailSet
        theDic._master = theHeader
        theDic._detail = theDetail

        MyDashboard.RunURLCommand(LanletecCommand, arg, String.Empty, theDic)
    End Sub

    Private theHost As String = String.Empty
    Private theArg As String = String.Empty

    ''' <summary>
    ''' Matching is case-insensitive against both the menu item's name and a text alias, so menu
    ''' clicks and link commands share one path; unmatched names go to the base class.
    ''' </summary>
    Public Overrides Sub RouteCommand(ByVal cmd As String)
        Try
            Select Case cmd.ToLower
                Case cmnDesign.Name.ToLower, "Design".ToLower
                    Dim template = MyTemplate()
                    If Not (String.IsNullOrWhiteSpace(template)) Then
                        ' The template is resolved to a file and opened with its associated
                        ' program for editing.
                        Dim TemplateName As String = BO.FlexcelRepository.GetTemplateName(template)
                        Process_Launcher.Process_Start(TemplateName)
                    Else
                        SendMsg("Template name is defined in Excel Template Box or from Query Designer Code. Both of them are empty now")
                    End If
                Case cmnExcel.Name.ToLower, "Excel".ToLower
                    Me.Cursor = Cursors.WaitCursor
                    Dim outputFileName = SaveAsExcel()
                    Alert(Helper.velvatixCmdArgs.NewFileAlert(outputFileName))
                Case cmnSaveAsPdf.Name.ToLower, "SaveAsPdf".ToLower
                    Me.Cursor = Cursors.WaitCursor
                    Dim outputFileName = SaveAsPfd()
                    Alert(Helper.velvatixCmdArgs.NewFileAlert(outputFileName))
                Case cmnPrint.Name.ToLower, "Print".ToLower
                    Me.WebBrowser1.ShowPrintDialog()
                Case cmnSendEmail.Name.ToLower, "email"
                    ' The current page URL is passed to the process launcher before the message is
                    ' shown.
                    Process_Launcher.Process_Start(Me.WebBrowser1.Url.ToString)
                    SendMsg("not supported yet")
                Case cmnOriginal.Name.ToLower, "original"
                    ZoomOriginal()
                Case cmnZoomIn.Name.ToLower, "zoomin", "+"
                    ZoomIn()
                Case cmnZoomOut.Name.ToLower, "zoomout", "-"
                    ZoomOut()
                Case Else
                    MyBase.RouteCommand(cmd)
            End Select
        Catch ex As Exception
            MyDashboard.SendMsg(ex)
            MsgBox.ShowError(ex)
        End Try
        Me.Cursor = Cursors.Arrow
    End Sub

    ''' <summary>
    ''' Current zoom percentage, applied through the browser's optical zoom command.
    ''' </summary>
    Private _zoom As Integer = 100
    ''' <summary>
    ''' The browser's ActiveX object is late-bound, so ExecWB is resolved at run time; errors,
    ''' including an unloaded page, are reported but not thrown.
    ''' </summary>
    Private Sub Zoom(ByVal ratio As Integer)
        Try
            Dim objIn As Object = Nothing

            Dim webBrowser As Object = Me.WebBrowser1.ActiveXInstance
            webBrowser.ExecWB(Exec.OLECMDID_OPTICAL_ZOOM, ExecOpt.OLECMDEXECOPT_DONTPROMPTUSER, CType(0 + ratio, Integer), IntPtr.Zero)

            'Update the display ratio to the XML setting!
            Dim savedZoom As Integer = Helper.StrUtilities.Nz(_settings...<Zoom>.Value, 100)
            If ratio <> savedZoom Then
                _zoom = ratio
                _settings.InsertUpdate(<Zoom><%= ratio %></Zoom>)
            End If
        Catch ex As Exception
            SendMsg(ex)
        End Try
    End Sub

    Private Sub ZoomIn()
        ' Steps of 10 capped at 300 percent; a restored 295 goes to 300.
        _zoom = Math.Min(_zoom + 10, 300)
        Zoom(_zoom)
    End Sub

    Private Sub ZoomOut()
        ' Steps of 10 floored at 40 percent; 45 goes to 40.
        _zoom = Math.Max(_zoom - 10, 40)
        Zoom(_zoom)
    End Sub

    Private Sub ZoomOriginal()
        _zoom = 100
        Zoom(_zoom)
    End Sub

    Private Enum Exec
        OLECMDID_OPTICAL_ZOOM = &H3F '63 '*** OLECMDID
    End Enum

    Private Enum ExecOpt
        OLECMDEXECOPT_DODEFAULT = 0
        OLECMDEXECOPT_PROMPTUSER = 1
        OLECMDEXECOPT_DONTPROMPTUSER = 2
        OLECMDEXECOPT_SHOWHELP = 3
    End Enum

    ''' <summary>
    ''' Nothing prints without a template; the workbook is run on demand if not yet loaded, and
    ''' AllVisibleSheets is False so not every visible sheet is printed.
    ''' </summary>
    Protected Overrides Sub PrintToPaper()
        Dim theTemplate As String = MyTemplate()
        If String.IsNullOrEmpty(theTemplate) Then Return
        If _xls Is Nothing Then Run()
        If _xls Is Nothing Then Return
        Dim pd = New FlexCel.Render.FlexCelPrintDocument(_xls)
        pd.AllVisibleSheets = False
        pd.Print()
    End Sub

    ''' <summary>
    ''' Menu clicks route by the item's Name; cmnReport has no case of its own, so it goes to the
    ''' base RouteCommand.
    ''' </summary>
    Private Sub cmn_Click(sender As Object, e As EventArgs) Handles cmnPrint.Click, cmnExcel.Click, cmnSaveAsPdf.Click, cmnSendEmail.Click, cmnOriginal.Click, cmnZoomOut.Click, cmnZoomIn.Click, cmnDesign.Click, cmnReport.Click
        RouteCommand(CType(sender, ToolStripMenuItem).Name)
    End Sub
End Class
End Namespace
