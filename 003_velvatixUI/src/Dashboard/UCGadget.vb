' Base dashboard gadget control. It holds a gadget's identity, display options, command URLs and
' monitored-variable flags, and converts them to and from an XML settings element that is stored
' compressed in a repository. Loading goes through ReadGadgetSettingFromRFMSC or LoadGadget into
' RestoreSettingFromXML and then the AfterLoadSettingsOptions hook; SaveSettingsToXML rebuilds the
' element from the fields. Data comes from an Excel template, or the QD id when no template is
' set, which Run fills into a FlexCel workbook cached per template name in the parent dashboard
' and read by ReadData, PrepareAndRunCommand and the export functions. Many actions need the
' control to sit inside a DDBUC, found through MyDashboard.
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Controls
Imports velvatix.BO
Imports velvatix.BO.Gadget
Imports velvatix.BO.SQLBuilder
Imports velvatix.Helper
Imports velvatix.Helper.Context
Imports velvatix.UI.Extensions

Namespace Dashboard
Public Class UCGadget
    Inherits XtraUserControl
    Implements IGadget
    Protected _gadgetID As String = ""
    Public _gadgetCode As String = String.Empty '--> Store gadget's BO datasource here
    Friend _showBorder As Boolean = False
    Friend _tileIcon As String = String.Empty
    Protected _image As Image = Nothing
    Protected _isReset As Boolean = False
    Protected _isNew As Boolean = True
    Friend _title As String = String.Empty
    Friend _ext As String = String.Empty
    Friend _selectCommand As String = String.Empty
    Friend _selectionChangedCommand As String = String.Empty
    Friend _checkedCommand As String = String.Empty
    Friend _doubleClickCommand As String = String.Empty
    ''' <summary>
    ''' Created lazily by DrillDownCommands, so it is never read directly; always go through the
    ''' property.
    ''' </summary>
    Dim _drilldownCommands As List(Of ContextMenuURLCommand)
    ''' <summary>
    ''' Variables the template declares at design time, filled by DetectRequiredParameters; the
    ''' first value seen for a name is kept and later ones are ignored.
    ''' </summary>
    Protected _TemplateDefinedVariables As New Dictionary(Of String, String)
    Private _chkP1, _chkP2, _chkP3, _chkP4, _chkP5, _chkP6, _chkP7, _chkP8, _chkP9, _chkP10, _chkL1 As Boolean
    ''' <summary>
    ''' Extra variable names separated by commas, semicolons or pipes. After
    ''' DetectRequiredParameters it may also hold P1..P10/L1, which SaveSettingsToXML filters out
    ''' again.
    ''' </summary>
    Protected _monitoringVariables As String = String.Empty
    ''' <summary>The names of the P1..P10/L1 flags, which are saved as flags, not as extra variables.</summary>
    Private Const FlagNamesPattern As String = "^P[1-9]$|^P10$|^L1$"
    ''' <summary>
    ''' The last loaded or saved settings element. Nothing means nothing has been loaded yet, which
    ''' makes LoadGadget read from the repository and makes GetMonitoringVariables return an empty
    ''' list.
    ''' </summary>
    Protected _settings As XElement
    Friend _borderStyle As BorderStyles = BorderStyles.NoBorder
    Public _displayRange As String = String.Empty
    Public _template As String = String.Empty
    Public _qdID As String = String.Empty 'QD used in this gadget
    ''' <summary>
    ''' The filled workbook for this gadget's template. It is the same object the dashboard keeps in
    ''' its per-template cache, so several gadgets with one template share it.
    ''' </summary>
    Protected _xls As FlexCel.XlsAdapter.XlsFile = Nothing

    Public ReadOnly Property DrillDownCommands As List(Of ContextMenuURLCommand)
        Get
            If _drilldownCommands Is Nothing Then _drilldownCommands = New List(Of ContextMenuURLCommand)
            Return _drilldownCommands
        End Get
    End Property

    ''' <summary>
    ''' Each argument replaces the current value only when it is given: an empty ID keeps the old
    ''' id, and a Nothing pSettings keeps the old settings. The control name is always rebuilt, e.g.
    ''' ID "42" gives "G42".
    ''' </summary>
    Friend Sub SetContent(ByVal ID As String, ByVal pSettings As XElement)
        If Not String.IsNullOrWhiteSpace(ID) Then
            _gadgetID = ID
        End If
        MyBase.Name = $"G{_gadgetID}"
        If pSettings IsNot Nothing Then
            _settings = pSettings
        End If
    End Sub

    Protected ReadOnly Property MyGadgetInfo As GadgetInfo
        Get
            ' Looked up again on every access, so the GadgetInfoList cache invalidation in
            ' SaveGadgetSettings is picked up by IsEditable.
            Return GadgetInfoList.GetGadgetInfo(_gadgetID)
        End Get
    End Property
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>The gadget of the given id; with no id a new gadget with an id of its own.</summary>
    Protected Sub New(ByVal id As String)
        Me.New()
        ' With no id, the text of a new Guid's hash code becomes the id and the gadget counts as
        ' new; a given id marks it as already stored.
        If String.IsNullOrWhiteSpace(id) Then
            _gadgetID = Guid.NewGuid.GetHashCode
            _isNew = True
        Else
            _gadgetID = id
            _isNew = False
        End If
        Name = String.Format("G{0}", _gadgetID)
    End Sub

    Public ReadOnly Property GadgetID As String Implements IGadget.GadgetID
        Get
            Return _gadgetID
        End Get
    End Property

    Public ReadOnly Property GetLayoutCode As String
        Get
            Return $"Gadget_{_gadgetID}.glo"
        End Get
    End Property

    Public ReadOnly Property GadgetCode As String Implements IGadget.GadgetCode
        Get
            Return _gadgetCode
        End Get
    End Property

    Public Function GetGadgetType() As String Implements IGadget.GetGadgetType
        Return Me.GetType.ToString
    End Function

    Public Overrides Function ToString() As String
        Return _gadgetID
    End Function

    ''' <summary>
    ''' Fixes the id and marks the gadget as stored before loading. The "GA4" repository is tried
    ''' first and "GAD" only when GA4 has no entry for the id. Settings are restored before
    ''' AfterLoadSettingsOptions so overrides see the restored fields.
    ''' </summary>
    Public Sub ReadGadgetSettingFromRFMSC(ByVal GadgetId As String)
        Dim rpo As New velvatix.BO.RFMSCRepository("GA4")
        Dim s As String = String.Empty
        _gadgetID = GadgetId
        _isNew = False
        MyBase.Name = $"G{GadgetId}"
        If rpo.DataExists(GadgetId) Then
            s = rpo.LoadFromRepository(GadgetId, False)
        Else
            Dim rps As New RFMSCRepository("GAD")
            s = rps.LoadFromRepository(GadgetId, False)
        End If
        RestoreSettingFromXML(s)
        AfterLoadSettingsOptions()
    End Sub

    Public Overridable Sub LoadGadget() Implements IGadget.LoadGadget
        ' Settings passed in through SetContent or restored earlier stop a repository read here;
        ' set _settings to Nothing to force a reload.
        If _settings Is Nothing Then
            ReadGadgetSettingFromRFMSC(GadgetID)
        End If
    End Sub

    Public Function MyDashboard() As DDBUC
        Return Me.GetParent(Of DDBUC)()
    End Function
    Public Overridable ReadOnly Property Description As Object
        Get
            Return ResStr(Me.GetType.ToString.Leaf) & ": " & _title
        End Get
    End Property


    Public Property Title As String Implements IGadget.Title
        Get
            Return _title
        End Get
        Set(value As String)
            _title = Nz(value, String.Empty)
        End Set
    End Property
    Public Overridable ReadOnly Property ExtendedDesc As Object
        Get
            Return _ext
        End Get
    End Property

    Public Overridable ReadOnly Property Image As Image
        Get
            Return _image
        End Get
    End Property

    Protected ReadOnly Property IsEditable As Boolean
        Get
            ' Editing the gadget is limited to the user who owns the gadget, while IsLayoutable
            ' checks the owner of the hosting dashboard instead.
            Return MyGadgetInfo.Owner.Equals(velvatixContext.CurrentUserCode())
        End Get
    End Property

    Protected ReadOnly Property IsLayoutable As Boolean
        Get
            Return MyDashboard.MyDDB.Owner.Equals(velvatixContext.CurrentUserCode())
        End Get
    End Property

    Public Property UseP1 As Boolean
        Get
            Return _chkP1
        End Get
        Set(value As Boolean)
            _chkP1 = value
        End Set
    End Property

    Public Property UseP2 As Boolean
        Get
            Return _chkP2
        End Get
        Set(value As Boolean)
            _chkP2 = value
        End Set
    End Property

    Public Property UseP3 As Boolean
        Get
            Return _chkP3
        End Get
        Set(value As Boolean)
            _chkP3 = value
        End Set
    End Property

    Public Property UseP4 As Boolean
        Get
            Return _chkP4
        End Get
        Set(value As Boolean)
            _chkP4 = value
        End Set
    End Property

    Public Property UseP5 As Boolean
        Get
            Return _chkP5
        End Get
        Set(value As Boolean)
            _chkP5 = value
        End Set
    End Property

    Public Property UseP6 As Boolean
        Get
            Return _chkP6
        End Get
        Set(value As Boolean)
            _chkP6 = value
        End Set
    End Property

    Public Property UseP7 As Boolean
        Get
            Return _chkP7
        End Get
        Set(value As Boolean)
            _chkP7 = value
        End Set
    End Property

    Public Property UseP8 As Boolean
        Get
            Return _chkP8
        End Get
        Set(value As Boolean)
            _chkP8 = value
        End Set
    End Property

    Public Property UseP9 As Boolean
        Get
            Return _chkP9
        End Get
        Set(value As Boolean)
            _chkP9 = value
        End Set
    End Property

    Public Property UseP10 As Boolean
        Get
            Return _chkP10
        End Get
        Set(value As Boolean)
            _chkP10 = value
        End Set
    End Property

    Public Property UseL1 As Boolean
        Get
            Return _chkL1
        End Get
        Set(value As Boolean)
            _chkL1 = value
        End Set
    End Property


    Public Function GetMonitoringVariables() As List(Of String) Implements IGadget.GetMonitoringVariables
        Dim lst As New List(Of String)
        ' Until settings exist, no variables are monitored, even if flags or _monitoringVariables
        ' were set in code.
        If _settings Is Nothing Then Return lst

        ' Flags come first in the fixed order P1..P10, L1, then the free-text names follow.
        If UseP1 Then lst.Add("P1")
        If UseP2 Then lst.Add("P2")
        If UseP3 Then lst.Add("P3")
        If UseP4 Then lst.Add("P4")
        If UseP5 Then lst.Add("P5")
        If UseP6 Then lst.Add("P6")
        If UseP7 Then lst.Add("P7")
        If UseP8 Then lst.Add("P8")
        If UseP9 Then lst.Add("P9")
        If UseP10 Then lst.Add("P10")
        If UseL1 Then lst.Add("L1")

        '_monitoringVariables could contain duplicated dashboard variables (with L key for example)
        'so, ignore it: we don't need the key, but just monitor the value of those variables
        For Each s As String In _monitoringVariables.Split(","c, ";"c, "|"c)
            If String.IsNullOrWhiteSpace(s) OrElse lst.Contains(s) Then Continue For
            lst.Add(s)
        Next

        Return lst
    End Function

    Public Overridable Sub RouteCommand(cmd As String)
        Try
            ' Only the reset-layout command is handled here; overrides add their own cases and can
            ' call this for the rest.
            Select Case cmd
                Case "cmnResetLayout"
                    ResetLayout()
            End Select
        Catch ex As Exception
            MyDashboard.SendMsg(ex)
            MsgBox.ShowError(ex)
        End Try
        Me.Cursor = Cursors.Arrow
    End Sub
    Public Sub InvalidateCache() Implements IGadget.InvalidateCache
        ' Only drops this gadget's reference. The next Run still takes the workbook from the
        ' dashboard cache when one is stored there for the template.
        _xls = Nothing
    End Sub


    Public Overridable Sub RefreshGadget() Implements IGadget.RefreshGadget
        GadgetRootPanel.BorderStyle = _borderStyle
    End Sub

    Protected Sub SendMsg(Msg As String)
        If MyDashboard() IsNot Nothing Then
            MyDashboard.SendMsg(Msg)
        Else
            Alert(velvatixCmdArgs.NewTextAlert(Msg))
        End If
    End Sub

    Protected Sub SendMsg(format As String, ParamArray params() As Object)
        Alert(velvatixCmdArgs.NewTextAlert(format, params))
    End Sub

    Protected Sub Alert(Args As velvatixCmdArgs)
        ' Alerts are forwarded only when the gadget is hosted in a dashboard; otherwise they are
        ' dropped.
        If MyDashboard() IsNot Nothing Then
            MyDashboard.Alert(Args)
        End If
    End Sub

    Protected Sub SendMsg(ex As Exception)
        If MyDashboard() IsNot Nothing Then
            MyDashboard.SendMsg(ex)
        Else
            MsgBox.ShowError(ex)
        End If
    End Sub
    Protected Function PrepareCommand(ByVal UrlCmd As String, Optional InitialDictionary As Dictionary(Of String, String) = Nothing) As velvatixCmdArgs
        ' An empty command yields Nothing, so callers must check for it.
        If String.IsNullOrEmpty(UrlCmd) Then Return Nothing
        If InitialDictionary IsNot Nothing Then
            ' Caller-supplied values are applied first, so they win over dashboard and workbook
            ' values for the same name.
            UrlCmd = UrlCmd.DecorateWithDictionary(InitialDictionary, False, "")
        End If
        Dim VarList As List(Of String) = UrlCmd.GetBoxedVariables(False)
        ' GetGadgetDictionary runs the template, so it is only built when boxed variables are
        ' still left after the first substitution.
        If VarList.Count > 0 Then
            Dim lst As Dictionary(Of String, String) = GetGadgetDictionary()
            UrlCmd = UrlCmd.DecorateWithDictionary(lst, False, "")
        End If
        Return velvatixCmdArgs.NewArgsFromURLLink(UrlCmd)
    End Function

    Friend Overridable Sub PrepareAndRunCommands(ByVal UrlCmd As String)
        PrepareAndRunCommand(UrlCmd)
    End Sub

    Friend Overridable Sub PrepareAndRunCommand(ByVal UrlCmd As String, Optional InitialDictionary As Dictionary(Of String, String) = Nothing)
        If String.IsNullOrEmpty(UrlCmd) Then Return
        Try
            Dim Args As velvatixCmdArgs = PrepareCommand(UrlCmd, InitialDictionary)

            Dim rslt As Object = Nothing
            ' When the URL names no target gadget but gives a range, the template is run and that
            ' range of this gadget's workbook is read and passed along as the command's data.
            If Args.GetValueByKey("gadget", String.Empty) = String.Empty Then
                If Not String.IsNullOrEmpty(Args.GetValueByKey("range", String.Empty)) Then
                    Me.Run()
                    If _xls IsNot Nothing Then
                        rslt = Args.ReadDataFromExcel(_xls)
                    End If
                End If
            End If
            ' Shortcut, arguments and target window all come from the prepared URL; any failure in
            ' preparing or running ends up as an alert, not an exception.
            MyDashboard.RunURLCommand(Args.ShortCut, Args._urlArgs, Args.GetValueByKey("window", String.Empty), rslt)

        Catch ex As Exception
            Alert(ex.CreateVelvatixCmdArg)
        End Try
    End Sub

    ''' <summary>
    ''' Only the workbook already held is read; the template is not run here, so without one the
    ''' data source is set to Nothing.
    ''' </summary>
    Friend Overridable Sub AssignDataSourceToCmdArgs(pArgs As velvatixCmdArgs)
        If pArgs Is Nothing Then Return

        Dim v As Object = Nothing
        If _xls IsNot Nothing Then
            v = pArgs.ReadDataFromExcel(_xls)
        End If
        pArgs._bo = v
    End Sub

    Private Function ImageData() As String
        ' The icon is stored as PNG base64 text, and an empty string is saved when there is no
        ' image.
        If Image Is Nothing Then Return String.Empty
        Return ToBase64String(Image, Imaging.ImageFormat.Png)
    End Function

    Protected Overridable Function SaveSettingsToXML() As XElement
        ' A fresh element is built on every save, so nothing from the previously loaded XML
        ' survives unless it is written again below.
        _settings = <Gadget id=<%= GadgetID %> gadgetType=<%= GetGadgetType() %>>
                        <%= "" %>
                    </Gadget>

        _settings.SetAttributeValue("header", Title)
        _settings.SetAttributeValue("GadgetCode", _gadgetCode)
        _settings.SetAttributeValue("extDesc", _ext)
        _settings.SetElementValue("DisplayRange", _displayRange)
        _settings.SetElementValue("ExcelTemplate", _template)
        _settings.SetElementValue("QD", _qdID)
        _settings.SetElementValue("icon", ImageData)
        _settings.SetElementValue("TileIcon", _tileIcon)
        _settings.SetElementValue("ShowBorder", _showBorder)
        ' The border style is taken from the panel as currently displayed, not from _borderStyle,
        ' and stored as its integer value.
        _settings.SetElementValue("_borderStyle", CInt(GadgetRootPanel.BorderStyle))

        _settings.SetElementValue("_selectCommand", _selectCommand)
        _settings.SetElementValue("_selectionChangedCommand", _selectionChangedCommand)
        _settings.SetElementValue("_checkedCommand", _checkedCommand)
        _settings.SetElementValue("_doubleClickCommand", _doubleClickCommand)

        _settings.SetElementValue("P1", UseP1)
        _settings.SetElementValue("P2", UseP2)
        _settings.SetElementValue("P3", UseP3)
        _settings.SetElementValue("P4", UseP4)
        _settings.SetElementValue("P5", UseP5)
        _settings.SetElementValue("P6", UseP6)
        _settings.SetElementValue("P7", UseP7)
        _settings.SetElementValue("P8", UseP8)
        _settings.SetElementValue("P9", UseP9)
        _settings.SetElementValue("P10", UseP10)
        _settings.SetElementValue("L1", UseL1)
        ' The flags are saved above, so only the template's own variables are kept here.
        _settings.SetElementValue("_monitoringVariables", String.Join(",", _monitoringVariables.Split(","c, ";"c, "|"c).Where(Function(s) Not s.MatchesRegExp(FlagNamesPattern, True))))

        ' The drill-down commands are appended as a child element, which RestoreSettingFromXML
        ' finds again by the name DrillDownCommands.
        _settings.Add(ContextMenuURLCommand.SaveCommandsToXML(DrillDownCommands))
        Return _settings
    End Function
    Private Function SaveSettingToXML() As XElement Implements IGadget.SaveSettingToXML
        Return SaveSettingsToXML()
    End Function


    Protected Overridable Sub RestoreSettingFromXML(xmlStr As String)
        ' An empty string leaves every field as it was and keeps any existing settings element.
        If String.IsNullOrWhiteSpace(xmlStr) Then
            ' A gadget with nothing stored yet starts from empty settings, which the overrides read as defaults.
            If _settings Is Nothing Then _settings = New XElement("Gadget")
            Return
        End If
        Try
            ' Stored settings may be compressed, as SaveGadgetSettings writes them, or plain XML.
            If IsCompressedString(xmlStr) Then
                xmlStr = Decompress(xmlStr)
            End If
            ' _settings is replaced only after parsing succeeds; malformed XML is logged and the
            ' old element and fields stay.
            _settings = XElement.Parse(xmlStr)

            _gadgetCode = Nz(_settings.@GadgetCode, String.Empty)
            _title = Nz(_settings.@header, String.Empty)
            _ext = Nz(_settings.@extDesc, String.Empty)
            ' On a sequence of elements, Value gives the first match's value or Nothing when none
            ' exists, so Nz supplies the default for settings saved before an element existed.
            _template = Nz(_settings.Descendants("ExcelTemplate").Value, String.Empty)
            _displayRange = Nz(_settings.Descendants("DisplayRange").Value, String.Empty)
            _qdID = Nz(_settings.Descendants("QD").Value, String.Empty)
            _tileIcon = Nz(_settings.Descendants("TileIcon").Value, String.Empty)
            _showBorder = Nz(_settings.Descendants("ShowBorder").Value, False)
            ' The stored integer is converted back to a BorderStyles value, with 0 used when the
            ' element is missing.
            _borderStyle = Nz(_settings.Descendants("_borderStyle").Value, 0).ToInteger
            _selectCommand = Nz(_settings.Descendants("_selectCommand").Value, String.Empty)
            _doubleClickCommand = Nz(_settings.Descendants("_doubleClickCommand").Value, String.Empty)
            _checkedCommand = Nz(_settings.Descendants("_checkedCommand").Value, String.Empty)
            _selectionChangedCommand = Nz(_settings.Descendants("_selectionChangedCommand").Value, String.Empty)


            UseP1 = Nz(_settings.Descendants("P1").Value, False)
            UseP2 = Nz(_settings.Descendants("P2").Value, False)
            UseP3 = Nz(_settings.Descendants("P3").Value, False)
            UseP4 = Nz(_settings.Descendants("P4").Value, False)
            UseP5 = Nz(_settings.Descendants("P5").Value, False)
            UseP6 = Nz(_settings.Descendants("P6").Value, False)
            UseP7 = Nz(_settings.Descendants("P7").Value, False)
            UseP8 = Nz(_settings.Descendants("P8").Value, False)
            UseP9 = Nz(_settings.Descendants("P9").Value, False)
            UseP10 = Nz(_settings.Descendants("P10").Value, False)
            UseL1 = Nz(_settings.Descendants("L1").Value, False)
            _monitoringVariables = Nz(_settings.Descendants("_monitoringVariables").Value, String.Empty)

            ' Cleared first so that restoring twice does not duplicate menu entries.
            Me.DrillDownCommands.Clear()
            Dim mn As XElement = _settings.Descendants("DrillDownCommands").FirstOrDefault     'Context menu
            Dim ls As List(Of ContextMenuURLCommand) = ContextMenuURLCommand.RestoreCommandsFromXML(mn)
            Me.DrillDownCommands.AddRange(ls)
        Catch ex As Exception
            TextLogger.Log(ex)
        End Try
    End Sub
    Private Sub RestoreSettingFromXML_(xmlStr As String) Implements IGadget.RestoreSettingFromXML
        RestoreSettingFromXML(xmlStr)
    End Sub

    <Obsolete> _
Public Sub SaveGadgetSettings()

        Dim rps As New velvatix.BO.RFMSCRepository("GA4")
        ' The existing lookup value for this gadget is kept, and the current user is used only
        ' when none is stored.
        Dim usr As String = rps.ReadLookup(Me.GadgetID)
        usr = Nz(usr, velvatixContext.CurrentUserCode())
        rps.SaveToRepositoryWithLookup(Me.GadgetID, Compress(SaveSettingsToXML.ToString), False, usr)

        ' Cached gadget info is dropped so MyGadgetInfo reflects the new save.
        GadgetInfoList.InvalidateCache()
    End Sub

    Public Overridable Sub ResetLayout()
        Dim rpo As New LayoutRepository
        ' The stored layout is reset, then read back and applied. After the restore, _settings is
        ' normally not Nothing, so LoadGadget usually skips the repository read.
        rpo.ResetLayout(GetLayoutCode)

        Dim s As String = rpo.GetLayout(GetLayoutCode)
        RestoreSettingFromXML(s)
        LoadGadget()
        _isReset = True
    End Sub

    Protected Overridable Sub AfterLoadSettingsOptions()
    End Sub

    Protected Function MyTemplate() As String
        ' Without a template the QD id is used as the template name, and that choice is written
        ' back into _template. For example, an empty _template and _qdID "Q1" make both "Q1".
        If String.IsNullOrWhiteSpace(_template) Then _template = _qdID
        Return _template
    End Function

    Private Function Template() As String Implements IGadget.Template
        Return MyTemplate()
    End Function

    Protected Sub DetectRequiredParameters()
        Dim xls As String = MyTemplate()
        If String.IsNullOrEmpty(xls) Then Return

        ' Design-time variables of the template are added to the monitored list, except the
        ' P1..P10/L1 flag names and names already present.
        Dim lst As Dictionary(Of String, String) = FlexelReporter.GetDesignTimeVariables(xls)
        Dim varLst As List(Of String) = GetMonitoringVariables()

        Dim itm As KeyValuePair(Of String, String)
        For Each itm In lst
            If _TemplateDefinedVariables IsNot Nothing AndAlso (Not _TemplateDefinedVariables.ContainsKey(itm.Key)) Then
                _TemplateDefinedVariables.Add(itm.Key, itm.Value)
            End If

            If itm.Key.MatchesRegExp(FlagNamesPattern, True) OrElse varLst.Contains(itm.Key) Then Continue For
            varLst.Add(itm.Key)
        Next

        ' The stored list now also includes any enabled flags, since GetMonitoringVariables puts
        ' them first.
        _monitoringVariables = String.Join(",", varLst.ToArray)
    End Sub
    Protected Sub Run()
        _template = MyTemplate()
        If String.IsNullOrEmpty(_template) Then Exit Sub
        ' The cache belongs to the dashboard and is keyed by template name, so a workbook built
        ' here is reused by every gadget with the same template.
        Dim lst As Dictionary(Of String, FlexCel.XlsAdapter.XlsFile) = MyDashboard.GetCachedXLS
        If lst.ContainsKey(_template) AndAlso lst(_template) IsNot Nothing Then
            _xls = lst(_template)
        Else
            ' Parameters are detected before building so the monitored list matches the template.
            ' Without a QD the dashboard dataset feeds the report; with a QD, the query feeds it.
            DetectRequiredParameters()
            If String.IsNullOrEmpty(_qdID) Then
                FlexelReporter.CreateReportInMemory(_xls, MyDashboard.GetDashboardDataset(), _template, MyDashboard.MyDDB.GetDashboardVariables)
            ElseIf QDInfoList.ContainsCode(_qdID, Nothing) Then
                Dim query As QD = QD.GetQD(_qdID)
                FlexelReporter.CreateReportInMemory(_xls, query, _template, MyDashboard.MyDDB.GetDashboardVariables)
            Else
                ' A QD id that is not in QDInfoList stops with a business-rule error and nothing
                ' is cached.
                ExceptionThower.BusinessRuleStop( _
                    ResStr("Query {0} doesn't exist or is hidden by security setting"), _qdID)
            End If
            ' The workbook left in _xls is stored under the template name for later calls.
            lst.Add(_template, _xls)
        End If

    End Sub

    Public Function ReadData(ByVal NameRange As String, Optional ReadHtml As Boolean = False) As DataTable
        ' The template is run on first use. If it cannot be built, for example because no template
        ' is set, Nothing is returned.
        If _xls Is Nothing Then Run()
        If _xls IsNot Nothing Then
            Dim lst As New Dictionary(Of String, String)
            lst.Add("range", NameRange)
            Dim rd As New ExcelReader(_xls)
            ' Formulas are kept as they are rather than replaced by values, and HTML text is read
            ' only when asked.
            rd._burnDownFormula = False
            rd._readHtmlText = ReadHtml
            Dim v As Object = rd.ReadToDataTable(lst)
            If TypeOf v Is DataTable Then Return v
            ' For a master-detail range, only the master table is returned.
            If TypeOf v Is MasterDetailSet Then Return (CType(v, MasterDetailSet))._master
        End If
        Return Nothing
    End Function

    Public Function ReadQDData() As DataTable
        ' Without a known QD there is nothing to extract, so Nothing is returned.
        If String.IsNullOrEmpty(_qdID) OrElse QDInfoList.ContainsCode(_qdID, Nothing) = False Then Return Nothing
        Dim q As QD = QD.GetQD(_qdID)
        ' Dashboard variables are applied to the query's filters before extraction.
        q.DecorateFilters(MyDashboard.MyDDB.GetDashboardVariables)
        Return q.Extract("", "")
    End Function

    Protected Function GetGadgetDictionary() As Dictionary(Of String, String)
        ' Runs the template so that the workbook's single-cell named ranges can be added to the
        ' dashboard variables.
        Run()
        Dim lst As Dictionary(Of String, String) = MyDashboard.MyDDB.GetDashboardVariables

        If _xls IsNot Nothing Then
            Dim xlsLst As Dictionary(Of String, String) = _xls.GetSingleNameRange2Dic()
            lst.Merge(xlsLst, True)
        End If
        Return lst
    End Function
    Public Overridable Function FlexcelOutput(cmd As String) As String Implements IGadget.FlexcelOutput
        Try

            Dim TemplateName As String = MyTemplate()
            Dim mf As String
            ' Saved files are announced with a file alert. Only Preview and ViewerPdfFiles return
            ' the PDF path; every other command returns an empty string.
            If cmd = "Excel" OrElse cmd = "ExcelF" Then
                mf = SaveAsExcel()
                Alert(velvatixCmdArgs.NewFileAlert(mf))
            ElseIf cmd = "Word" Then
                mf = SaveAsWord()
                Alert(velvatixCmdArgs.NewFileAlert(mf))
            ElseIf cmd = "Pdf" Then
                mf = SaveAsPfd()
                Alert(velvatixCmdArgs.NewFileAlert(mf))
            ElseIf cmd = "Html" OrElse cmd = "Send" Then
                mf = SaveAsHtml()
                Alert(velvatixCmdArgs.NewFileAlert(mf))
            ElseIf cmd = "ViewerPdfFiles" OrElse cmd = "Preview" Then
                Return SaveAsPfd()
            ElseIf cmd = "Print" Then
                PrintToPaper()
            ElseIf cmd = "Report" Then
                If _xls Is Nothing Then Run()

                Dim r As RDInfo = Nothing
                ' For a registered report, the output format picks the export: P gives PDF, X
                ' gives Excel and W gives Word. Any other format, or a template that is not
                ' registered, opens the PDF in a PDFViewUC part.
                If RDInfoList.ContainsCode(TemplateName, r) Then
                    If r.OutputFormat.Equals("P") Then
                        Dim mfn As String = SaveAsPfd()
                        Alert(velvatixCmdArgs.NewFileAlert(mfn))
                    ElseIf (r.OutputFormat.Equals("X")) Then
                        Dim mfn As String = SaveAsExcel()
                        Alert(velvatixCmdArgs.NewFileAlert(mfn))
                    ElseIf (r.OutputFormat.Equals("W")) Then
                        SaveAsWord()
                    Else
                        Dim f As String = SaveAsPfd()
                        With MyDashboard()
                            .SendCmd(New velvatixCmdArgs(GetType(PDFViewUC).ToClassSchemaName.Leaf, f) With {.IsUCPart = True}, Nothing)
                        End With
                    End If
                Else
                    Dim f As String = SaveAsPfd()
                    With MyDashboard()
                        .SendCmd(New velvatixCmdArgs(GetType(PDFViewUC).ToClassSchemaName.Leaf, f) With {.IsUCPart = True}, Nothing)
                    End With
                End If
            End If
        Catch ex As Exception
            TextLogger.Log(ex)
        End Try
        Me.Cursor = Cursors.Arrow
        Return String.Empty
    End Function

    Protected Overridable Sub PrintToPaper()
        ExceptionThower.BusinessRuleStop("Print to paper is not implemented yet")
    End Sub

    Protected Function SaveAsExcel() As String
        Dim TemplateName As String = MyTemplate()
        If String.IsNullOrEmpty(TemplateName) Then Return String.Empty
        If _xls Is Nothing Then Run()

        ' Each export gets a new time-stamped file name, so earlier files are not overwritten.
        Dim mf As String = FlexcelRepository.GetReportFileNameWithTimeStamp(TemplateName, False)
        _xls.Save(mf)
        Return mf
    End Function
    ''' <summary>
    ''' The workbook is built if needed and written as PDF; the path of the written file is
    ''' returned.
    ''' </summary>
    Protected Function SaveAsPfd() As String
        Dim TemplateName As String = MyTemplate()
        If String.IsNullOrEmpty(TemplateName) Then Return String.Empty
        If _xls Is Nothing Then Run()

        Dim s As String = _xls.SaveAsPdf(TemplateName, "")
        Return s
    End Function
    ''' <summary>
    ''' Follows the same pattern as SaveAsPfd but writes HTML, which is also used for the Send
    ''' command.
    ''' </summary>
    Protected Function SaveAsHtml() As String
        Dim TemplateName As String = MyTemplate()
        If String.IsNullOrEmpty(TemplateName) Then Return String.Empty
        If _xls Is Nothing Then Run()

        Dim s As String = _xls.SaveAsHtml(TemplateName)
        Return s
    End Function
    ''' <summary>
    ''' The Word output is built from the RTF template and does not use the Excel workbook. The QD
    ''' is read from _settings, not from _qdID; with none, a placeholder dataset is used.
    ''' </summary>
    Protected Function SaveAsWord() As String
        Dim TemplateName As String = MyTemplate()
        If String.IsNullOrEmpty(TemplateName) Then Return String.Empty
        DetectRequiredParameters()
        Dim FileName As String = RtfRepository.GetReportFileName(TemplateName)
        If String.IsNullOrEmpty(_settings.Descendants("QD").Value) Then
            Return RtfReporter.CreateReport(DataSetFactory.GetFakeDataset(), TemplateName, MyDashboard.MyDDB.GetDashboardVariables)
        Else
            Dim query As QD = QD.GetQD(_settings.Descendants("QD").Value)

            Return RtfReporter.CreateReport(query, TemplateName, MyDashboard.MyDDB.GetDashboardVariables)
        End If

    End Function
    Public Sub AddContextMenu(pHitPoint As Point)
        Try
            ' Variables of the dashboard part fill in the drill-down URLs and captions. The
            ' template entry, when there is one, starts its own group below them.
            Dim initialDic As Dictionary(Of String, String) = MyDashboard.GetPartDictionary()
            Dim m As New DevExpress.Utils.Menu.DXPopupMenu
            m.MenuViewType = DevExpress.Utils.Menu.MenuViewType.Menu
            If DrillDownCommands.Count > 0 Then
                For Each itm As DevExpress.Utils.Menu.DXMenuItem In Me.CreateDrillDownMenus(initialDic)
                    m.Items.Add(itm)
                Next
            End If

            Dim templateMenu As DevExpress.Utils.Menu.DXMenuItem = Me.CreateOpenTemplateMenu()
            If templateMenu IsNot Nothing Then
                templateMenu.BeginGroup = True
                m.Items.Add(templateMenu)
            End If
            Dim r As New DevExpress.Utils.Menu.SkinMenuManager(DevExpress.LookAndFeel.UserLookAndFeel.Default)
            CType(m, DevExpress.Utils.Menu.IDXDropDownControl).Show(r, Me, pHitPoint)
        Catch ex As Exception
            Me.AlertError(ex)
        End Try
    End Sub

    Protected Function CreateDrillDownMenus(initialDic As Dictionary(Of String, String)) As List(Of DevExpress.Utils.Menu.DXMenuItem)
        Dim lst As New List(Of DevExpress.Utils.Menu.DXMenuItem)

        With DrillDownCommands
            If .Count > 0 Then
                For Each cmd As ContextMenuURLCommand In DrillDownCommands
                    ' A command whose URL is empty after substitution gets no menu item.
                    Dim s As String = cmd.UrlCommand.DecorateWithDictionary(initialDic, False, "")
                    If String.IsNullOrEmpty(s) Then
                        Continue For
                    End If

                    Dim caption As String = cmd.Caption
                    ' Captions are substituted only when they contain boxed variables.
                    If caption.GetBoxedVariables(False).Count > 0 Then
                        caption = caption.DecorateWithDictionary(initialDic, False, "")
                    End If
                    Dim itm As New DevExpress.Utils.Menu.DXMenuItem(caption)
                    itm.Image = cmd.Image
                    itm.BeginGroup = cmd.BeginGroup
                    lst.Add(itm)
                    ' The click handler runs the original URL, not the substituted one;
                    ' PrepareCommand fills it again at click time. Multi-target commands are sent
                    ' without the part dictionary.
                    AddHandler itm.Click, Sub()
                                              If cmd.IsMultiTarget Then
                                                  PrepareAndRunCommands(cmd.UrlCommand)
                                              Else
                                                  PrepareAndRunCommand(cmd.UrlCommand, initialDic)
                                              End If
                                          End Sub
                Next cmd
            End If
        End With

        Return lst
    End Function
    Protected Function CreateUploadPictureMenu(key As String) As DevExpress.Utils.Menu.DXMenuItem
        Dim e As New DevExpress.Utils.Menu.DXMenuItem(ResStr("Upload Image"), Sub()
                                                                                  Try
                                                                                      ' The image upload is handed to the dashboard with
                                                                                      ' the given key, and the gadget is refreshed
                                                                                      ' afterwards to show the result.
                                                                                      Dim args As New velvatixCmdArgs("imgupload", key)
                                                                                      MyDashboard.RunURLCommand(args)
                                                                                      Me.RefreshGadget()
                                                                                  Catch ex As Exception
                                                                                      Me.AlertError(ex)
                                                                                  End Try
                                                                              End Sub, ResourceProxy.GetImg("btnUp", Nothing))
        Return e
    End Function
    Protected Function CreateOpenTemplateMenu() As DevExpress.Utils.Menu.DXMenuItem

        ' The menu item exists only when a template or QD id is set, and it opens the template
        ' file from the Flexcel repository.
        If Not String.IsNullOrWhiteSpace(MyTemplate()) Then
            Dim itm As New DevExpress.Utils.Menu.DXMenuItem(ResStr("Template"), Sub()
                                                                                    Try
                                                                                        Process_Launcher.Process_Start(FlexcelRepository.GetTemplateName(MyTemplate))
                                                                                    Catch ex As Exception
                                                                                        Me.AlertError(ex)
                                                                                    End Try
                                                                                End Sub, ResourceProxy.GetImg("miniExcel", Nothing))
            itm.BeginGroup = True
            Return itm
        End If
        Return Nothing
    End Function
End Class
End Namespace
