' Dashboard gadget that shows a web page in an embedded WebBrowser. The constructor either makes a
' new gadget ID or takes the one it is given, and names the control from that ID. LoadGadget reads
' saved settings if none are loaded yet, then navigates to _url. RefreshGadget only navigates
' again. The URL and the scroll-bar flag are written to the settings XML and read back from it.
Imports System.Xml.Linq
Imports DevExpress.XtraBars
Imports velvatix.BO
Imports velvatix.BO.Gadget
Imports velvatix.Helper

Namespace Dashboard
Public Class BrowserGadget
    Inherits UCGadget

    Public _url As String = String.Empty


    Public Sub New(ByVal id As String)

        ' This call is required by the designer.
        InitializeComponent()

        If String.IsNullOrWhiteSpace(id) Then
            ' A new gadget gets its ID from the hash code of a fresh GUID, turned into a decimal
            ' string, and is marked new.
            _gadgetID = CStr(Guid.NewGuid().GetHashCode())
            _isNew = True
        Else
            _gadgetID = id
            _isNew = False
        End If

        ' The control name is the ID with a G prefix, so an ID of 12345 gives the name G12345.
        Name = String.Format("G{0}", _gadgetID)

        WebBrowser1.AllowWebBrowserDrop = False
        WebBrowser1.ScriptErrorsSuppressed = True
    End Sub

    Public Overrides Sub LoadGadget()
        Try
            ' Reads the stored settings only when none are loaded yet, so calling this again
            ' reuses the current _settings.
            If _settings Is Nothing Then ReadGadgetSettingFromRFMSC(GadgetID)
            Me.Cursor = Cursors.WaitCursor
            WebBrowser1.Navigate(Nz(_url, "blank"))
            GadgetRootPanel.BorderStyle = _borderStyle
        Catch ex As Exception
            TextLogger.Log(ex)
            SendMsg(ex)
        End Try

        ' Reset after the Try block, so the wait cursor is cleared even when navigation fails and
        ' the error is logged.
        Me.Cursor = Cursors.Arrow
    End Sub

    Public Overrides Sub RefreshGadget()
        Try
            Me.Cursor = Cursors.WaitCursor
            WebBrowser1.Navigate(Nz(_url, "blank"))
        Catch ex As Exception
            TextLogger.Log(ex)
            SendMsg(ex)
        End Try
        Me.Cursor = Cursors.Arrow
    End Sub

    Protected Overrides Function SaveSettingsToXML() As XElement
        Dim res As XElement = MyBase.SaveSettingsToXML()
        res.SetElementValue("Url", _url)
        res.SetElementValue("ScrollBarsEnabled", WebBrowser1.ScrollBarsEnabled)
        Return res
    End Function

    Protected Overrides Sub RestoreSettingFromXML(ByVal xmlStr As String)
        MyBase.RestoreSettingFromXML(xmlStr)
        _url = Nz(_settings...<Url>.Value, String.Empty)

        ' A missing element falls back to the string True, so older settings without this element
        ' keep scroll bars on.
        WebBrowser1.ScrollBarsEnabled = CBool(Nz(_settings...<ScrollBarsEnabled>.Value, "True"))

    End Sub

End Class
End Namespace
