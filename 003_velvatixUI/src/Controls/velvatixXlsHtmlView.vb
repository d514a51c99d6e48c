Imports FlexCel.Core
Imports FlexCel.XlsAdapter
Imports velvatix.UI.Extensions

Namespace Controls
Partial Public Class velvatixXlsHtmlView
	Inherits DevExpress.XtraEditors.XtraUserControl
    Implements IpbsControl

	''' <summary>
	''' Suffix of the id from GetIdValue, which LoadItems passes to Xls2Htm and uses to name the
	''' written report file.
	''' </summary>
	Private _ctrId As String = String.Empty
	Private _xls As FlexCel.XlsAdapter.XlsFile
	Private theHost As String = String.Empty
	Private theArg As String = String.Empty
    ''' <summary>
    ''' Zoom percentage applied to the browser. SaveSettings and RestoreSettings persist it, and
    ''' ZoomIn and ZoomOut keep it between 40 and 300.
    ''' </summary>
    Public _zoom As Integer = 100

    Public Function GetIdValue() As String Implements IpbsControl.GetIdValue
        ' For example, ctrId "A1" gives "velvatixXlsHtmlView_A1".
        Return "velvatixXlsHtmlView" + "_" + _ctrId
    End Function

    Public Sub New(ctrId As String)
        Me._ctrId = ctrId
        Me.InitializeComponent()
    End Sub

    ''' <summary>
    ''' Turns the workbook into HTML, writes it to a timestamped file and points the browser at that
    ''' file. Any exception is logged, not rethrown.
    ''' </summary>
    Sub LoadItems(pXls As XlsFile, Optional pDisplayRange As String = "")
        Try
            ' Checked before _xls is assigned, so a disposed browser leaves the previous workbook
            ' in place.
            If WebBrowser1.IsDisposed Then Return

            ' Stored before the Nothing check, so passing Nothing also clears the workbook that
            ' the Navigating handler later reads.
            Me._xls = pXls
            If Me._xls Is Nothing Then Return

            ' Both conversions change the passed workbook itself before the HTML is built, so its
            ' links come out as lanletec anchors that the Navigating handler intercepts.
            velvatix.BO.FlexelReporter.ConvertXLBFormular2Hyperlink(Me._xls, "lanletec://ANALYSERUI")
            velvatix.BO.FlexelReporter.ConvertNavigationTag2Hyperlink(Me._xls)

            Dim idValue = Me.GetIdValue
            Dim xls2h As New velvatix.BO.Xls2Htm(Me._xls, idValue)
            ' Set before building the HTML, so cells keep the values already in the workbook.
            Me._xls.OptionsRecalcMode = TSheetCalcMode.Manual
            Dim lnkHtm = xls2h.BuildHtmlForm(pDisplayRange)

            lnkHtm = System.Text.RegularExpressions.Regex.Replace(lnkHtm, "\<img src\=\'[^\s]+\/Images\/", "<img src='Images/")
            lnkHtm = System.Text.RegularExpressions.Regex.Replace(lnkHtm, "link://", "\\")

            If Not velvatix.Helper.Context.velvatixContext.DebugMode AndAlso Not Me.DesignMode Then
                ' Outside debug and design mode, the quoted value just before an lanletec anchor is
                ' replaced with "Lanletec Link".
                lnkHtm = System.Text.RegularExpressions.Regex.Replace(lnkHtm, "\""[^\""]+\""(?=>\<a href\=\""lanletec:)", """Lanletec Link""")
            End If

            ' The name comes from the control id plus a timestamp. WriteAllText with False
            ' overwrites any existing file.
            Dim sp = velvatix.BO.FlexcelRepository.GetReportHtmFileNameWithTimeStamp(idValue)
            My.Computer.FileSystem.WriteAllText(sp, lnkHtm, False)

            ' When needed, an overlay shows the same HTML, and its link clicks are sent through
            ' the Navigating handler with a synthesized event. Both views therefore share the same
            ' lanletec routing.
            If XlsHtmlTableView.Needed Then XlsHtmlTableView.ShowOver(WebBrowser1, lnkHtm, Sub(u) WebBrowser1_Navigated(WebBrowser1, New System.Windows.Forms.WebBrowserNavigatingEventArgs(u, "")))
            ' Loading the file URI passes the Navigating handler untouched, because it is a file,
            ' and then raises DocumentCompleted, which applies the zoom.
            Me.WebBrowser1.Url = (New Uri(sp))
        Catch ex As Exception
            velvatix.Helper.TextLogger.Log(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Runs before each navigation, so setting e.Cancel keeps the browser on the report page.
    ''' </summary>
    Private Sub WebBrowser1_Navigated(sender As Object, e As System.Windows.Forms.WebBrowserNavigatingEventArgs) Handles WebBrowser1.Navigating
        Try

            Dim lp As Uri = e.Url
            If (lp.Scheme.Equals("lanletec", System.StringComparison.OrdinalIgnoreCase)) Then
                e.Cancel = True
                Dim Host = lp.Host
                Dim Args As String = String.Empty
                If lp.ToString.Contains("?") Then Args = System.Text.RegularExpressions.Regex.Replace(lp.ToString, "^[^\=]*\=|\&$", String.Empty)
                ' Only text that IsCompressedString rejects is URL-decoded.
                If Not velvatix.Helper.Compressor.IsCompressedString(Args) Then Args = System.Web.HttpUtility.UrlDecode(Args)
                ' Names returned here are read from the current workbook and substituted into
                ' Args. With none, Args goes on unchanged.
                Dim Vars As List(Of String) = velvatix.Helper.jalratoExtensions.GetBoxedVariables(Args, False)

                Dim rd As New BO.ExcelReader(Me._xls)
                If Vars.Count > 0 Then
                    Dim varDic = rd.ReadToDictionary(Vars)
                    Args = velvatix.Helper.jalratoExtensions.DecorateWithDictionary(Args, varDic, False, "")
                End If

                ' Built from the final, substituted Args. It selects what ReadToDataTable reads
                ' for the parent's command.
                Dim paraDic = velvatix.Helper.jalratoExtensions.SplitToParaDic(Args, True)

                Dim dt As DataTable = Nothing

                Dim ParentFrm As UCBase = Me.GetParent(Of UCBase)()

                ' With no UCBase ancestor the command is dropped, though navigation is already
                ' cancelled.
                If Not ParentFrm Is Nothing Then
                    dt = DirectCast(rd.ReadToDataTable(paraDic), DataTable)
                    ParentFrm.RunURLCommand(Host, Args, String.Empty, dt)
                End If

            ElseIf lp.Scheme = "about" Then
            ElseIf IsExternalWebLink(lp) AndAlso velvatix.Helper.jalratoExtensions.MatchesRegExp(lp.AbsoluteUri, "vendor\-site\.example|product\-site\.example", True) Then
                Process_Launcher.Process_Start(lp.AbsoluteUri)
                e.Cancel = True
            ElseIf Not lp.IsFile Then
                If IsExternalWebLink(lp) Then Process_Launcher.Process_Start(lp.AbsoluteUri)
                e.Cancel = True
            End If
        Catch ex As Exception
            velvatix.Helper.TextLogger.Log(ex)
        End Try
    End Sub

    Private Shared Function IsExternalWebLink(u As Uri) As Boolean
        ' Mailto counts as external, so mail links also go to the launcher.
        Return u.Scheme = Uri.UriSchemeHttp OrElse u.Scheme = Uri.UriSchemeHttps OrElse u.Scheme = Uri.UriSchemeMailto
    End Function

	''' <summary>
	''' OLE command id passed to ExecWB for optical zoom.
	''' </summary>
	Private Enum Exec
		OLECMDID_OPTICAL_ZOOM = 63
	End Enum

	Private Enum ExecOpt
		OLECMDEXECOPT_DODEFAULT = 0
		OLECMDEXECOPT_PROMPTUSER = 1
		OLECMDEXECOPT_DONTPROMPTUSER = 2
		OLECMDEXECOPT_SHOWHELP = 3
	End Enum

	''' <summary>
	''' Shows plain text in place of a report. The resulting about: navigation is let through by the
	''' Navigating handler.
	''' </summary>
	Public Sub SetEmptyBrowser(ByVal DisplayText As String)
		WebBrowser1.Url = Nothing
		WebBrowser1.DocumentText = DisplayText
	End Sub

    Public Sub RestoreSettings(ByVal Xml As System.Xml.Linq.XElement) Implements IpbsControl.RestoreSettings
        ' A missing element yields Nothing, so BorderStyle falls back to 0 and Zoom to 100; the
        ' zoom is applied at the next DocumentCompleted.
        PanelControl1.BorderStyle = velvatix.Helper.jalratoExtensions.ToInteger(velvatix.Helper.StrUtilities.Nz(Xml.Descendants(XName.Get("BorderStyle", "")).Value, 0))
        _zoom = velvatix.Helper.jalratoExtensions.ToInteger(velvatix.Helper.StrUtilities.Nz(Xml.Descendants(XName.Get("Zoom", "")).Value, 100))
    End Sub

    ''' <summary>
    ''' Writes the same BorderStyle and Zoom elements that RestoreSettings reads, so the two
    ''' round-trip.
    ''' </summary>
    Public Function SaveSettings() As System.Xml.Linq.XElement Implements IpbsControl.SaveSettings
        Dim pxml As New XElement(XName.Get("velvatixControl", ""))
        pxml.Add(New XElement(XName.Get("BorderStyle", ""), CInt(PanelControl1.BorderStyle)))
        pxml.Add(New XElement(XName.Get("Zoom", ""), _zoom))
        Return pxml
    End Function

    Public Function GetCoreControl() As Object Implements IpbsControl.GetCoreControl
        Return WebBrowser1
    End Function

    Public Sub SaveState() Implements IpbsControl.SaveState

    End Sub

    Public Sub LoadState() Implements IpbsControl.LoadState

    End Sub

	Private Sub WebBrowser1_DocumentCompleted(sender As System.Object, e As System.Windows.Forms.WebBrowserDocumentCompletedEventArgs) Handles WebBrowser1.DocumentCompleted
        ' Every completed load, including each LoadItems, applies the stored zoom.
        Zoom(_zoom)
    End Sub

    Private Sub Zoom(ratio As Integer)
        Try
            Dim args As Object = Nothing
            ' ActiveXInstance is typed Object, so the ExecWB call below is bound at run time.
            Dim MshtmlHtmlDoc = Me.WebBrowser1.ActiveXInstance


            ' On failure _zoom keeps the value ZoomIn or ZoomOut already set.
            MshtmlHtmlDoc.ExecWB(Exec.OLECMDID_OPTICAL_ZOOM, ExecOpt.OLECMDEXECOPT_DONTPROMPTUSER, ratio - 0, IntPtr.Zero)
            ' Updated only after ExecWB succeeds, so a restored or reset value is kept in step
            ' with what the browser shows.
            Me._zoom = ratio
        Catch ex As Exception
            velvatix.Helper.TextLogger.Log(ex)
        End Try
    End Sub

    Public Sub ZoomIn()
        ' Steps of 10 within 40 to 300 percent; 295 goes to 300.
        Me._zoom = Math.Min(Me._zoom + 10, 300)
        Zoom(Me._zoom)
    End Sub

    Public Sub ZoomOut()
        ' The floor is 40, so 45 goes to 40.
        Me._zoom = Math.Max(Me._zoom - 10, 40)
        Zoom(Me._zoom)
    End Sub

    Public Sub ZoomOriginal()
        ' Resets to 100 percent whatever the previous value was.
        Me._zoom = 100
        Zoom(Me._zoom)
    End Sub

    Sub Translate() Implements IpbsControl.Translate

    End Sub
End Class
End Namespace
