' Shows one dashboard (a DDB business object) as a DevExpress layout control whose items host
' gadget controls. The constructor resolves the DDB from the command arguments. Load registers the
' gadget layout item types and calls RestoreLayout, which builds the items in one of three ways:
' from the combined XML in the layout repository, from the older "DDB" settings tree, or from the
' DDB's gadget list. It then copies P0–P10 and L1 argument values onto the DDB and loads every
' gadget. Commands and URL links change those variables through SetDDBVariables, and UpdateGadgets
' refreshes only the gadgets that monitor a variable in the DDB's dirty set. The layout is saved
' when the view is left with gadgets present and when the settings flyout closes, and the FlexCel
' workbook cache is cleared before gadgets reload or refresh.
Imports System.ComponentModel

Imports DevExpress.Utils
Imports DevExpress.XtraBars.Docking2010.Views.WindowsUI
Imports DevExpress.XtraBars.Docking2010.Views
Imports DevExpress.XtraLayout
Imports DevExpress.XtraLayout.Utils

Imports velvatix.Helper
Imports velvatix.Helper.Context
Imports velvatix.BO
Imports velvatix.BO.Gadget

Imports velvatix.UI.Extensions
Imports System.Text.RegularExpressions
Imports DevExpress.Utils.Menu
Imports DevExpress.Utils.Frames
Imports DevExpress.XtraEditors
Imports FlexCel.XlsAdapter

Namespace Dashboard
''' <summary>
''' Dashboard part built on UCBase. Most code reads the dashboard through MyDDB rather than _DDB, so
''' a missing DDB shows up as a blank one instead of Nothing.
''' </summary>
Public Class DDBUC
    Inherits UCBase


    ''' <summary>
    ''' Starts as the context's current BE code and is replaced by the resolved DDB's own _DTB. It
    ''' appears in the open and create log lines.
    ''' </summary>
    Private _DTB As String = String.Empty
    ''' <summary>
    ''' Copied from the context's current LDG when the control is constructed.
    ''' </summary>
    Private _LDG As String = String.Empty
    Private _dic As Dictionary(Of String, String)
    ''' <summary>
    ''' Dashboard business object. The constructor leaves it non-Nothing, using BlankDDB as the last
    ''' fallback, and SaveLayout replaces it with the object that Save returns.
    ''' </summary>
    Private _DDB As BO.Gadget.DDB

    ''' <summary>
    ''' An empty base key falls back to the full name of the DDB type, so the type acts as the
    ''' default security key. The constructor overrides it with "NotAccessible" for dashboards
    ''' hidden by security settings.
    ''' </summary>
    Public Overrides Property SecurityKey() As String
        Get
            Return If(String.IsNullOrEmpty(MyBase.SecurityKey), GetType(DDB).ToString, MyBase.SecurityKey)
        End Get
        Set(ByVal value As String)
            MyBase.SecurityKey = value
        End Set
    End Property
    ''' <summary>
    ''' Once a DDB is held, this part is identified by the DDB's string form; otherwise by the base
    ''' identity.
    ''' </summary>
    Public Overrides Function GetIdValue() As Object
        If Not _DDB Is Nothing Then
            Return _DDB.ToString
        End If
        Return MyBase.GetIdValue()
    End Function

    ''' <summary>
    ''' The DDB is resolved in stages. First it is looked up by link text. If that fails, a page
    ''' code is derived from the default parameter and, when the info list holds that page, the DDB
    ''' is loaded by its full key. A key reported as duplicated yields the not-accessible
    ''' placeholder. Anything still unresolved becomes the blank DDB.
    ''' </summary>
    Public Sub New(ByVal Args As velvatixCmdArgs)
        _args = Args
        ' A missing argument object is replaced by an empty one, so the later GetDefaultParameter,
        ' GetEntityCode and dictionary calls always have an instance to work on.
        If _args Is Nothing Then
            _args = New velvatixCmdArgs
        End If
        Me.InitializeComponent()

        _DTB = velvatixContext.CurrentBECode
        _LDG = velvatixContext.CurrentLDG
        ' Base layout code for this part. GetLayoutCode below is overridden to return the DDB's
        ' own code instead.
        _layoutCode = "DDB"
        Dim DdbOid As String = _args.GetDefaultParameter()
        Dim BE As String = _args.GetEntityCode()
        _DDB = DDBInfoList.GetDDB_ByLinkText(DdbOid, BE)
        If _DDB Is Nothing Then
            ' With RightToLeft the match is the last run of characters containing no colon. For
            ' example, "A:B:12" yields "12", which as an integer formats to the page code "0012".
            Dim strPart As String = Regex.Match(DdbOid, "[^:]+", RegexOptions.RightToLeft).Value
            Dim page As String = String.Format("{0:0000}", strPart.ToInteger)
            Dim info As DDBInfo = Nothing
            ' The page code is only used to test whether the info list knows this page; the DDB
            ' itself is then loaded by the full default parameter and entity code.
            If DDBInfoList.ContainsCode(BE, page, info) Then
                _DDB = DDB.GetDDB(DdbOid, BE)
            Else
                ' The not-accessible placeholder is used only when the key is reported as
                ' duplicated. Otherwise _DDB stays Nothing here and the blank DDB is assigned
                ' below.
                If DDB.KeyDuplicatedV45(BE, DdbOid) Then
                    _DDB = DDB.NotAccessibleDDB
                End If
            End If
        End If
        ' A resolved dashboard takes over its own _DTB, replacing the context value set earlier.
        If Not _DDB Is Nothing Then
            _DTB = _DDB._DTB
        Else
            _DDB = DDB.BlankDDB
        End If
        ' Checked after the blank fallback, so _DDB is never Nothing at this point.
        If _DDB._IsHiddenBySecuritySetting Then
            SecurityKey = "NotAccessible"
        End If
    End Sub

    ''' <summary>
    ''' Each gadget item type is registered twice: as a fixed item type for the customization form,
    ''' and with a property-grid wrapper so its properties can be edited there. All registration
    ''' happens before RestoreLayout, so the types are known when stored layouts are applied.
    ''' </summary>
    Private Sub DDBUI_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        root.RegisterCustomPropertyGridWrapper(GetType(ExcelGadgetLayoutItem), GetType(ExcelGadgetLayoutItemProperties))
        root.RegisterFixedItemType(GetType(ExcelGadgetLayoutItem))
        root.RegisterCustomPropertyGridWrapper(GetType(GridGadgetLayoutItem), GetType(GridGadgetLayoutItemProperties))
        root.RegisterFixedItemType(GetType(GridGadgetLayoutItem))
        root.RegisterCustomPropertyGridWrapper(GetType(SpreadGadgetLayoutItem), GetType(SpreadGadgetLayoutItemProperties))
        root.RegisterFixedItemType(GetType(SpreadGadgetLayoutItem))
        root.RegisterCustomPropertyGridWrapper(GetType(PivotGadgetLayoutItem), GetType(PivotGadgetLayoutItemProperties))
        root.RegisterFixedItemType(GetType(PivotGadgetLayoutItem))
        root.RegisterCustomPropertyGridWrapper(GetType(ListGadgetLayoutItem), GetType(ListGadgetLayoutItemProperties))
        root.RegisterFixedItemType(GetType(ListGadgetLayoutItem))
        root.RegisterCustomPropertyGridWrapper(GetType(ChartGadgetLayoutItem), GetType(ChartGadgetLayoutItemProperties))
        root.RegisterFixedItemType(GetType(ChartGadgetLayoutItem))
        root.RegisterCustomPropertyGridWrapper(GetType(GridLVGadgetLayoutItem), GetType(GridLVGadgetLayoutItemProperties))
        root.RegisterFixedItemType(GetType(GridLVGadgetLayoutItem))
        root.RegisterCustomPropertyGridWrapper(GetType(BandGridGadgetLayoutItem), GetType(BandGridGadgetLayoutItemProperties))
        root.RegisterFixedItemType(GetType(BandGridGadgetLayoutItem))
        root.RegisterCustomPropertyGridWrapper(GetType(TreeGadgetLayoutItem), GetType(TreeGadgetLayoutItemProperties))
        root.RegisterFixedItemType(GetType(TreeGadgetLayoutItem))
        root.RegisterCustomPropertyGridWrapper(GetType(GaugeGadgetLayoutItem), GetType(GaugeGadgetLayoutItemProperties))
        root.RegisterFixedItemType(GetType(GaugeGadgetLayoutItem))
        root.RegisterCustomPropertyGridWrapper(GetType(TileGadgetLayoutItem), GetType(TileGadgetLayoutItemProperties))
        root.RegisterFixedItemType(GetType(TileGadgetLayoutItem))
        root.RegisterCustomPropertyGridWrapper(GetType(BrowserGadgetLayoutItem), GetType(BrowserGadgetLayoutItemProperties))
        root.RegisterFixedItemType(GetType(BrowserGadgetLayoutItem))
        root.RegisterCustomPropertyGridWrapper(GetType(HyperLinkGadgetLayoutItem), GetType(HyperLinkGadgetLayoutItemProperties))
        root.RegisterFixedItemType(GetType(HyperLinkGadgetLayoutItem))
        root.RegisterCustomPropertyGridWrapper(GetType(ButtonGadgetLayoutItem), GetType(ButtonGadgetLayoutItemProperties))
        root.RegisterFixedItemType(GetType(ButtonGadgetLayoutItem))
        root.RegisterCustomPropertyGridWrapper(GetType(TextGadgetLayoutItem), GetType(TextGadgetLayoutItemProperties))
        root.RegisterFixedItemType(GetType(TextGadgetLayoutItem))
        root.RegisterCustomPropertyGridWrapper(GetType(RangeControlGadgetLayoutItem), GetType(RangeControlGadgetLayoutItemProperties))
        root.RegisterFixedItemType(GetType(RangeControlGadgetLayoutItem))
        root.RegisterCustomPropertyGridWrapper(GetType(MapGadgetLayoutItem), GetType(MapGadgetLayoutItemProperties))
        root.RegisterFixedItemType(GetType(MapGadgetLayoutItem))

        ' The "Layout" command calls ShowCustomizationForm, which opens the DDBLayout form
        ' registered here.
        root.RegisterUserCustomizatonForm(GetType(DDBLayout))
        ' The customization form edits the gadgets through the property wrappers registered above.
        root.OptionsCustomizationForm.ShowPropertyGrid = True
        RestoreLayout()
    End Sub


    ''' <summary>
    ''' Read-only access to the dashboard. It falls back to a fresh blank DDB when the field is
    ''' Nothing, so callers never need a null check.
    ''' </summary>
    Public ReadOnly Property MyDDB() As velvatix.BO.Gadget.DDB
        Get
            Return If(_DDB Is Nothing, DDB.BlankDDB(), _DDB)
        End Get
    End Property

    ''' <summary>
    ''' Caption produced by the DDB's DecoratedDescription from the non-empty argument dictionary,
    ''' so argument values can shape the title.
    ''' </summary>
    Public Overrides ReadOnly Property PartTitle() As String
        Get
            Return MyDDB.DecoratedDescription(_args.GetNonEmptyDictionary)
        End Get
    End Property


    ''' <summary>
    ''' Rebuilt on every call by scanning root.Items for layout control items whose control
    ''' implements IGadget, so it reflects items added or removed since the last call. The order
    ''' follows the Items collection, and the result is empty when root or its Items is Nothing.
    ''' </summary>
    Public Function MyGadgets() As List(Of IGadget)
        Dim gadgets As New List(Of IGadget)
        If Not Me.root Is Nothing AndAlso Not Me.root.Items Is Nothing Then
            For Each item In Me.root.Items
                If TypeOf item Is LayoutControlItem AndAlso TypeOf item.Control Is IGadget Then
                    gadgets.Add(item.Control)
                End If
            Next
        End If
        Return gadgets
    End Function

    ''' <summary>
    ''' Same scan as MyGadgets, but it returns the hosting layout items. SaveLayout needs their
    ''' names and RestoreLayout needs them to detect items that already exist.
    ''' </summary>
    Private Function MyGadgetLayoutControlItems() As List(Of LayoutControlItem)
        Dim gadgetLayoutControlItems As New List(Of LayoutControlItem)
        If Not Me.root Is Nothing Then
            For Each item In Me.root.Items
                If TypeOf item Is LayoutControlItem AndAlso TypeOf item.Control Is IGadget Then
                    gadgetLayoutControlItems.Add(item)
                End If
            Next
        End If
        Return gadgetLayoutControlItems
    End Function

    ''' <summary>
    ''' Enables or disables the layout control's right-click customization menu. OnNavigatedTo
    ''' passes true only in debug or design mode.
    ''' </summary>
    Public Sub ChangeCustomizationMode(ByVal OnOf As Boolean)
        root.AllowCustomizationMenu = OnOf
    End Sub

#Region "Command"

    ''' <summary>
    ''' Both actions are inserted at index 0, so Preview ends up first and Refresh second, ahead of
    ''' every base action.
    ''' </summary>
    Public Overrides Function MyActions() As List(Of DocumentAction)
        Dim list = MyBase.MyActions()
        list.Insert(0, NewDocumentAction("Refresh", "-", "", 32))
        list.Insert(0, NewDocumentAction("Preview", "-", "print/preview", 32))
        Return list
    End Function
    ''' <summary>
    ''' The captions here are the command strings that CanExcecute and RouteCommand match on.
    ''' Right-edge actions edit or create the dashboard; left-edge actions pin, share and export it.
    ''' </summary>
    Public Overrides Function MyContentContainerActions() As System.Collections.Generic.List(Of DevExpress.XtraBars.Docking2010.Views.WindowsUI.DelegateAction)
        Dim list = New List(Of DelegateAction)
        list.Add(NewDelegateAction(ActionEdge.Right, ActionType.Navigation, "Layout", String.Empty, "monoLayout", 32))
        list.Add(NewDelegateAction(ActionEdge.Right, ActionType.Navigation, "cmnResetLayout", String.Empty, "monoReset", 32))
        list.Add(NewDelegateAction(ActionEdge.Right, ActionType.Navigation, "Template", String.Empty, "monoTemplate", 32))
        list.Add(NewDelegateAction(ActionEdge.Right, ActionType.Navigation, "Parameters", String.Empty, "page/parameters", 32))
        list.Add(NewDelegateAction(ActionEdge.Right, ActionType.Navigation, "Copy", "", "", 32))
        list.Add(NewDelegateAction(ActionEdge.Right, ActionType.Navigation, "Create", String.Empty, "monoCreate32", 32))
        list.Add(NewDelegateAction(ActionEdge.Left, ActionType.Navigation, "Pin", String.Empty, "monoPin32", 32))

        list.Add(NewDelegateAction(ActionEdge.Left, ActionType.Navigation, "Share", String.Empty, "monoShare", 32))
        list.Add(NewDelegateAction(ActionEdge.Left, ActionType.Navigation, "Excel", String.Empty, "export/exporttoxls", 32))
        list.Add(NewDelegateAction(ActionEdge.Left, ActionType.Navigation, "Pdf", String.Empty, "export/exporttopdf", 32))
        Return list
    End Function

    ''' <summary>
    ''' Enables a command by its caption string. Commands not listed here are decided by the base
    ''' class.
    ''' </summary>
    Protected Overrides Function CanExcecute(ByVal cmd As String) As Boolean
        Select Case cmd
            Case "Refresh", "cmnResetLayout", "Template", "Parameters", "Excel", "Pdf", "Preview"
                Return True
            Case "Share"
                ' Share is enabled only for a saved dashboard that the current user owns and that
                ' is not yet shared.
                Return MyDDB.IsNew = False AndAlso MyDDB.Owner = velvatixContext.CurrentUserCode AndAlso MyDDB.Share = False
            Case "Pin"
                ' A part marked not pinnable never allows Pin. Otherwise the base class decides.
                If Me._pinable = False Then
                    Return False
                Else
                    Return MyBase.CanExcecute(cmd)
                End If
            Case "Create", "Copy"
                ' Create and Copy are offered only in debug or design mode, and even then the base
                ' class can still refuse them.
                If velvatixContext.DebugMode OrElse velvatixContext.DesignMode Then
                    Return MyBase.CanExcecute(cmd)
                End If
                Return False
            Case "Layout"
                ' Opening the customization form requires debug or design mode and does not
                ' consult the base class.
                Return velvatixContext.DebugMode OrElse velvatixContext.DesignMode
            Case Else
                Return MyBase.CanExcecute(cmd)
        End Select
    End Function

    ''' <summary>
    ''' Runs a command chosen by its caption. Any exception thrown while a command runs is reported
    ''' through SendMsg rather than propagated.
    ''' </summary>
    Protected Overrides Sub RouteCommand(ByVal cmd As String)
        Try
            Select Case cmd
                Case "Share"
                    MyDDB.DoShare()
                Case "cmnResetLayout"
                    ' The backup is written before the stored layout is deleted (see
                    ' ResetDashboardLayout). The message's {0} is filled with the current layout
                    ' code.
                    ResetDashboardLayout()
                    SendMsg("The current dashboard layout  has been backup as file '{0}_timestampt.dlo' in the layout folder. You can restore it later on", GetLayoutCode)
                ' "Para" is not among the listed actions. _flyoutRight_Hidden routes it when the
                ' settings panel asks for gadget settings, and it opens GadgetParameters in the
                ' centred flyout.
                Case "Para"
                    Dim obj As New GadgetParameters(Me)
                    OpenFlyoutCentered(obj)
                Case "Create"
                    ' Opens a fresh dashboard by sending a "DDB" command whose action is "Create".
                    SendCmd(New velvatixCmdArgs("DDB") With {._Action = cmd}, Nothing)
                Case "Copy"
                    ' The copy's description gets a translated prefix, e.g. "(Copied from
                    ' 0012)Sales" for page 0012 described as "Sales". The copy is saved before its
                    ' page is used to open it.
                    Dim newDDB As DDB = _DDB.CloneDDB(String.Empty)
                    newDDB.Description = String.Format("({0} {1}){2}", SatResourceProxy.ResStr("Copied from"), _DDB.DdbPage, _DDB.Description)
                    newDDB.Save()
                    Dim newEle As XElement = SaveLayout_DashboardAndGadgets_ToXml()
                    ' Written where RestoreLayout reads the combined layout (the layout repository), as
                    ' SaveLayout does when the gadgets are layout items (no gadget list to rebuild from).
                    If newDDB._gadgets.Count = 0 Then Call New LayoutRepository().UploadLayout(newDDB.GetLayoutCode, newEle.ToString)
                    ' Opens the copy through a new "DDB" command carrying its page as ID and its
                    ' own _DTB as entity.
                    SendCmd(New velvatixCmdArgs("DDB") With {.ID = newDDB.DdbPage, ._entity = newDDB._DTB}, Nothing)
                Case "Pin"
                    ' Pins the current command arguments as a shortcut.
                    BO.Apps.ADAT.PinShortCmd(_args, False, String.Empty)
                Case "Parameters"
                    OpenFlyoutRight()
                Case "Layout"
                    root.ShowCustomizationForm()

                Case "Template"
                    ' Collects the distinct non-empty template names used by the gadgets and
                    ' raises one download alert per name.
                    Dim template As List(Of String) = (From _gadget In MyGadgets() Where Not String.IsNullOrEmpty(_gadget.Template) Select tplName = _gadget.Template).Distinct.ToList
                    For Each tpl In template
                        Me.Alert(velvatixCmdArgs.DownloadTemplateFileAlert(BO.FlexcelRepository.GetTemplateName(tpl)))
                    Next
                Case "Preview"
                    Dim files As New List(Of velvatixCmdArgs)

                    ' Every non-Nothing cached workbook is saved as a PDF under its key and
                    ' wrapped in a PDFViewUC part. One file is sent directly with a "Preview:"
                    ' caption; several are grouped as tabs of a MultipleUCTabs part; none sends
                    ' nothing.
                    For Each kvp In GetCachedXLS()
                        If Not kvp.Value Is Nothing Then
                            Dim pdfFile = kvp.Value.SaveAsPdf(kvp.Key, "")
                            Dim args = New velvatixCmdArgs(GetType(PDFViewUC).ToClassSchemaName.Leaf, pdfFile) With {.IsUCPart = True}
                            files.Add(args)
                        End If
                    Next
                    If files.Count = 1 Then
                        files(0).Caption = String.Format(SatResourceProxy.ResStr("Preview:{0}"), PartTitle)
                        SendCmd(files(0), Nothing)
                    ElseIf files.Count > 1 Then
                        Dim previewPart = New velvatixCmdArgs(ContentContainerType.MultipleUCTabs.ToString) With {.IsUCPart = True}
                        previewPart.Caption = String.Format(SatResourceProxy.ResStr("Preview:{0}"), PartTitle)
                        For Each item In files
                            previewPart.MySubCmdArgs.Add(item)
                        Next
                        SendCmd(previewPart, Nothing)
                    End If

                ' Produces one FlexcelOutput per template. A gadget whose template was already
                ' output is skipped, but gadgets with a blank or whitespace template are always
                ' output. For example, templates A, A, "", "" give three outputs: the first A and
                ' both blanks.
                Case "Print", "Excel", "Pdf", "Html", "Word", "Send"
                    Dim usedTemplate As New List(Of String)
                    For Each _gadget In MyGadgets()
                        If Not usedTemplate.Contains(_gadget.Template) OrElse String.IsNullOrWhiteSpace(_gadget.Template) Then
                            _gadget.FlexcelOutput(cmd)
                            usedTemplate.Add(_gadget.Template)
                        End If
                    Next
                Case "Refresh"
                    ' The dashboard and gadget workbook caches are cleared first, so every refresh
                    ' rebuilds its data rather than reusing cached files.
                    InvalidateCache()
                    For Each gadget As IGadget In MyGadgets()
                        gadget.RefreshGadget()
                    Next
                Case Else
                    MyBase.RouteCommand(cmd)
            End Select
        Catch ex As Exception
            SendMsg(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Clears the caches, then calls LoadGadget on each gadget; the Refresh command calls
    ''' RefreshGadget instead.
    ''' </summary>
    Public Sub ReloadUCPart()
        InvalidateCache()
        For Each gadget As IGadget In MyGadgets()
            gadget.LoadGadget()
        Next
    End Sub

#End Region

#Region "Layout controls"

    ''' <summary>
    ''' Each dashboard stores its own layout under the code its DDB provides.
    ''' </summary>
    Protected Overloads Overrides ReadOnly Property GetLayoutCode() As String
        Get
            Return MyDDB.GetLayoutCode()
        End Get
    End Property

    ''' <summary>
    ''' Does nothing for an unsaved DDB. The current combined XML is written to the file named by
    ''' the backup layout code, overwriting it because append is False. The stored layout is then
    ''' deleted and RestoreLayout rebuilds from whatever the repository now returns, falling back to
    ''' the DDB's gadget list if that fails.
    ''' </summary>
    Public Sub ResetDashboardLayout()
        If MyDDB.IsNew Then Return
        Dim backupFileName As String = FileRepository.FullLayoutFileName(MyDDB.GetBackupLayoutCode())
        Dim element As XElement = SaveLayout_DashboardAndGadgets_ToXml()
        My.Computer.FileSystem.WriteAllText(backupFileName, element.ToString, False)
        Dim rep = New LayoutRepository
        rep.DeleteLayoutFile(GetLayoutCode)
        RestoreLayout()
    End Sub


    ''' <summary>
    ''' Combines the DDB's own XML, a "root" element holding the layout string, one settings element
    ''' per gadget, and the group caption images. RestoreLayout_DashboardAndGadget_FromXML reads
    ''' back each of these parts.
    ''' </summary>
    Public Function SaveLayout_DashboardAndGadgets_ToXml() As XElement

        Dim newele As XElement = MyDDB.SaveToXml
        newele.SetElementValue("root", FormLayout.SaveLayoutToString(root))
        For Each gad In MyGadgets()
            newele.Add(gad.SaveSettingToXML())
        Next
        newele.Add(root.SaveLayoutControlGroupCaptionImagesToXML())
        Return newele
    End Function

    Public Sub RestoreLayout_DashboardAndGadget_FromXML(ByVal xele As XElement)
        ' VB's Value on a sequence of elements returns the first element's value, or Nothing when
        ' there is no "root" element.
        Dim str As String = xele.Descendants("root").Value
        ' Dashboard parameters are taken from the XML only for an unsaved DDB; a saved DDB keeps
        ' its own.
        If MyDDB.IsNew Then
            MyDDB.RestoreParametersFromXML(xele)
        End If
        FormLayout.RestoreLayoutFromString(root, str)

        ' Gadget settings are indexed by gadget id, and only the first element for each id is
        ' kept. Later duplicates are ignored.
        Dim xeleGadgets As Dictionary(Of String, String) = New Dictionary(Of String, String)
        For Each _xele In xele.Descendants("Gadget")
            If Not xeleGadgets.ContainsKey(Nz(_xele.@id, String.Empty)) Then
                xeleGadgets.Add(_xele.@id, _xele.ToString)
            End If
        Next

        ' Settings reach only gadgets already in the layout. XML entries with no matching gadget
        ' id are ignored.
        For Each _gadget In MyGadgets()
            If xeleGadgets.ContainsKey(_gadget.GadgetID) Then
                _gadget.RestoreSettingFromXML(xeleGadgets(_gadget.GadgetID))
            End If
        Next
        ' FirstOrDefault passes Nothing when the XML has no GroupCaptionImages element.
        root.RestoreLayout_GroupCaptionImages(xele.Descendants("GroupCaptionImages").FirstOrDefault)

    End Sub

    ''' <summary>
    ''' Nothing is saved for an unsaved DDB with no gadgets. Otherwise the DDB's gadget list is
    ''' rebuilt from the layout, its layout string is stored, and the DDB is saved.
    ''' </summary>
    Public Overrides Sub SaveLayout()
        Dim gadgets = MyGadgets()
        If gadgets.Count = 0 AndAlso _DDB.IsNew Then Return
        ' Cleared before the scan so the list holds exactly the gadgets found in this save, keyed
        ' by layout item name.
        _DDB._gadgets.Clear()
        Dim changed As Boolean = False

        For Each lci In MyGadgetLayoutControlItems()
            ' GadgetLayoutItem entries neither enter the gadget list nor set changed. A layout
            ' made only of them is saved through the combined XML below.
            If TypeOf lci Is GadgetLayoutItem Then Continue For
            Dim gad As IGadget = lci.Control
            _DDB._gadgets.Add(lci.Name, New ChildGadget With {.GadgetId = gad.GadgetID, .GadgetType = gad.GetGadgetType})
            ' Each listed gadget saves its own settings. The cast requires the control to be a
            ' UCGadget.
            CType(gad, UCGadget).SaveGadgetSettings()
            changed = True
        Next
        _DDB._ddbLayout = FormLayout.SaveLayoutToString(root)
        ' Save returns the DDB object that this control keeps from now on.
        _DDB = _DDB.Save()
        ' The combined XML is uploaded only when no plain layout item was saved into the gadget
        ' list, so each save uses one of the two storage paths.
        If Not changed Then
            Dim element As XElement = SaveLayout_DashboardAndGadgets_ToXml()
            Dim rep = New LayoutRepository
            rep.UploadLayout(GetLayoutCode, element.ToString)
        End If

    End Sub

    ''' <summary>
    ''' An unsaved DDB is only logged as created; nothing is loaded, and OnShow opens the settings
    ''' flyout instead. A saved DDB is rebuilt, given its argument variables, has its gadgets
    ''' loaded, and is logged as viewed.
    ''' </summary>
    Protected Overrides Sub RestoreLayout()
        If MyDDB.IsNew Then
            ALOG.Log("User", "Dashboard", String.Format("Create Dashboard {0}({1})-{2}", _DDB.DdbPage, _DTB, _DDB.Description), "Create")
        Else

            ' A read version of "DDB" selects the older settings element tree instead of the
            ' layout repository.
            If MyDDB._readVersion = "DDB" Then
                RestoreLayoutControlFromXML_v_3_5(root, MyDDB.Settings)

            Else
                Try
                    ' Any failure while fetching, parsing or applying the combined XML drops to
                    ' the catch, which rebuilds the items from the DDB's gadget list and
                    ' _ddbLayout.
                    Dim str As String = New LayoutRepository().GetLayout(Me.GetLayoutCode)
                    Dim ele = XElement.Parse(str)
                    RestoreLayout_DashboardAndGadget_FromXML(ele)
                Catch ex As Exception
                    TextLogger.Log("Restore combined layout failed.")
                    For Each kvp In MyDDB._gadgets
                        ' A reset restores into the items already shown: those are kept, not added again.
                        If MyGadgetLayoutControlItems().Any(Function(i) i.Name = kvp.Key) Then Continue For
                        Dim newItem As LayoutControlItem = New LayoutControlItem
                        newItem.Name = kvp.Key
                        ' A gadget the loader cannot create becomes an ErrorGadget that shows the
                        ' unknown type, so one bad entry does not stop the restore.
                        Dim g As IGadget = GadgetLoader.LoadGadget(kvp.Value.GadgetType, kvp.Value.GadgetId)
                        If g Is Nothing Then g = New ErrorGadget With {._errorMessage = String.Format(ResStr("Gadget type '{0}' is unknown"), kvp.Value.GadgetType)}
                        ' For example, gadget id 7 gives the control name "G7".
                        CType(g, Control).Name = String.Format("G{0}", kvp.Value.GadgetId)
                        newItem.Control = g
                        root.AddItem(newItem)
                    Next
                    ' Item positions are applied only after every item has been added.
                    FormLayout.RestoreLayoutFromString(root, MyDDB._ddbLayout)
                End Try
            End If

            ' Keys P0 to P9, P10 and L1 (the variables a DDB has) from the arguments are written onto the dashboard
            ' properties of the same upper-cased name, e.g. "p3" sets P3. This happens before
            ' LoadGadget, so gadgets load with these values.
            Dim ddic = _args.GetNonEmptyDictionary()
            For Each kvp In ddic
                If kvp.Key.MatchesRegExp("^P10$|^P[0-9]$|^L1$", True) Then
                    Csla.Data.DataMapper.SetPropertyValue(MyDDB, kvp.Key.ToUpper, ddic(kvp.Key))
                End If
            Next

            ' Loading happens after the variables are set, so each gadget reads the link's values
            ' on first load.
            For Each gd In MyGadgets()
                gd.LoadGadget()
            Next
            ' The gadgets loaded with the link's values, so those count as applied.
            MyDDB._dirtyVariables.Clear()
            ALOG.Log("User", "Dashboard", String.Format("Open Dashboard {0}({1})-{2}", _DDB.DdbPage, _DTB, _DDB.Description), "View")
        End If
    End Sub


    ''' <summary>
    ''' Rebuilds the older nested layout. Only a "Cell" element's first child is examined; an empty
    ''' cell or a non-Cell element adds nothing. A "Splitter" child holds two child cells, which
    ''' become groups separated by a SplitterItem and placed side by side for Vertical orientation
    ''' or stacked otherwise. A "Gadget" child adds one gadget item.
    ''' </summary>
    Private Shared Sub RestoreLayoutControlFromXML_v_3_5(ByVal pRoot As DevExpress.XtraLayout.LayoutControl, ByVal ele As System.Xml.Linq.XElement)
        ' Turns the property grid on, as Load does.
        pRoot.OptionsCustomizationForm.ShowPropertyGrid = True
        If ele.Name = "Cell" Then

            Dim eleList As List(Of XElement) = ele.Elements.ToList

            If eleList.Count > 0 Then
                If eleList(0).Name = "Splitter" Then
                    ' Vertical orientation places the second group to the right; any other value,
                    ' including the "Horizontal" fallback, places it below.
                    Dim orientF As Boolean = DNz(eleList(0).@Orientation, "Horizontal") = "Vertical"
                    Dim distanceF As Integer = DNz(eleList(0).@SplitterDistance, 100)
                    Dim grp1 As LayoutControlGroup = NewGroup(eleList(0).Elements.ToList(0))
                    If grp1.Items.Count > 0 Then
                        Dim item As LayoutControlItem = TryCast(grp1.Items.Item(0), LayoutControlItem)
                        If Not item Is Nothing Then
                            item.SizeConstraintsType = SizeConstraintsType.Custom
                            ' The first item of the first group is capped along the split axis.
                            ' For example, Vertical with distance 250 gives a maximum width of 250
                            ' and 0 height; Horizontal gives a maximum height of 250 and 0 width.
                            ' The distance falls back to 100.
                            item.MaxSize = If(orientF = False, New System.Drawing.Size(0, distanceF), New System.Drawing.Size(distanceF, 0))
                        End If
                    End If

                    pRoot.AddGroup(grp1)
                    Dim splitterF As LayoutControlItem = pRoot.AddItem(New SplitterItem With {.Name = Guid.NewGuid.ToString}, grp1, If(orientF = True, InsertType.Right, InsertType.Bottom))

                    Dim grp2 As LayoutControlGroup = NewGroup(eleList(0).Elements.ToList(1))
                    pRoot.AddGroup(grp2, splitterF, If(orientF = True, InsertType.Right, InsertType.Bottom))
                ElseIf eleList(0).Name = "Gadget" Then
                    Dim gdSchemeName As String = Nz(eleList(0).@gadgetType, "Gadget")
                    Dim gdID As String = Nz(eleList(0).@id, String.Empty)
                    Dim newGad As IGadget = GadgetLoader.LoadGadget(gdSchemeName, gdID)
                    If Not newGad Is Nothing Then
                        If TypeOf newGad Is ErrorGadget Then
                            newGad = GadgetLoader.CreateGadget(gdSchemeName, gdID, eleList(0))
                            AddGadget(pRoot, newGad)
                        Else
                            AddGadget(pRoot, newGad)
                        End If

                    End If

                End If


            End If

        End If

    End Sub

    ''' <summary>
    ''' Same grammar as the method above, applied recursively, but it builds into a new captionless,
    ''' borderless group and returns it. The group name is the element's hash code converted to
    ''' text.
    ''' </summary>
    Private Shared Function NewGroup(ByVal ele As XElement) As LayoutControlGroup
        Dim group1 As LayoutControlGroup = New LayoutControlGroup
        group1.Name = ele.GetHashCode
        group1.TextVisible = False
        group1.GroupBordersVisible = False
        If ele.Name = "Cell" Then

            Dim eleList As List(Of XElement) = ele.Elements.ToList

            If eleList.Count > 0 Then
                If eleList(0).Name = "Splitter" Then
                    Dim orientF As Boolean = DNz(eleList(0).@Orientation, "Horizontal") = "Vertical"
                    Dim distanceF As Integer = DNz(eleList(0).@SplitterDistance, 100)
                    Dim grp1 As LayoutControlGroup = NewGroup(eleList(0).Elements.ToList(0))
                    If grp1.Items.Count > 0 Then
                        Dim item As LayoutControlItem = TryCast(grp1.Items.Item(0), LayoutControlItem)
                        If Not item Is Nothing Then
                            item.SizeConstraintsType = SizeConstraintsType.Custom
                            item.MaxSize = If(orientF = False, New System.Drawing.Size(0, distanceF), New System.Drawing.Size(distanceF, 0))
                        End If
                    End If
                    group1.AddItem(grp1)

                    ' Here the splitter is named after it is added; the root version names it
                    ' before.
                    Dim splitterF As LayoutControlItem = group1.AddItem(New SplitterItem, grp1, If(orientF = True, InsertType.Right, InsertType.Bottom))
                    splitterF.Name = Guid.NewGuid.ToString

                    Dim grp2 As LayoutControlGroup = NewGroup(eleList(0).Elements.ToList(1))
                    group1.AddItem(grp2, splitterF, If(orientF = True, InsertType.Right, InsertType.Bottom))
                ElseIf eleList(0).Name = "Gadget" Then
                    Dim gdSchemeName As String = Nz(eleList(0).@gadgetType, "Gadget")
                    Dim gdID As String = Nz(eleList(0).@id, String.Empty)

                    Dim newGad As IGadget = GadgetLoader.LoadGadget(gdSchemeName, gdID)
                    If Not newGad Is Nothing Then
                        If TypeOf newGad Is ErrorGadget Then
                            newGad = GadgetLoader.CreateGadget(gdSchemeName, gdID, eleList(0))
                            AddGadgetToGroup(group1, newGad)

                        Else
                            AddGadgetToGroup(group1, newGad)
                        End If

                    End If

                End If


            End If

        End If
        Return group1

    End Function

    ''' <summary>
    ''' Wraps the gadget in a caption-hidden layout item named by gadget id. The customization form
    ''' lists it as "Title-Leaf#Id", e.g. "Sales-ChartLeaf#12" for title Sales, type leaf ChartLeaf
    ''' and id 12.
    ''' </summary>
    Private Shared Sub AddGadgetToGroup(ByVal pGroup As LayoutGroup, ByVal gadget As UCGadget)
        Dim item As New LayoutControlItem
        item.Name = gadget.GadgetID
        item.Text = gadget.Title
        item.CustomizationFormText = String.Format("{0}-{1}#{2}", gadget.Title, gadget.GetType.ToClassSchemaName.Leaf, gadget.GadgetID)
        item.Control = gadget
        item.TextVisible = False
        Dim itm As LayoutItem = pGroup.AddItem(item)
    End Sub

    ''' <summary>
    ''' Same item construction as AddGadgetToGroup, but the item is added directly to the layout
    ''' control.
    ''' </summary>
    Private Shared Sub AddGadget(ByVal pRoot As LayoutControl, ByVal gadget As UCGadget)
        Dim item As New LayoutControlItem
        item.Name = gadget.GadgetID
        item.Text = gadget.Title
        item.CustomizationFormText = String.Format("{0}-{1}#{2}", gadget.Title, gadget.GetType.ToClassSchemaName.Leaf, gadget.GadgetID)
        item.Control = gadget
        item.TextVisible = False
        Dim itm As LayoutControlItem = pRoot.AddItem(item)
    End Sub
#End Region

#Region "FlexCel"

    ''' <summary>
    ''' Workbooks keyed by name, used by the Preview command. InvalidateCache sets the field to
    ''' Nothing, and the next GetCachedXLS call creates a new empty dictionary.
    ''' </summary>
    Private _cachedXlsFiles As Dictionary(Of String, FlexCel.XlsAdapter.XlsFile)

    ''' <summary>
    ''' Creates the dictionary lazily, so callers always receive a non-Nothing dictionary.
    ''' </summary>
    Public Function GetCachedXLS() As Dictionary(Of String, FlexCel.XlsAdapter.XlsFile)
        If _cachedXlsFiles Is Nothing Then
            _cachedXlsFiles = New Dictionary(Of String, FlexCel.XlsAdapter.XlsFile)
        End If
        Return _cachedXlsFiles
    End Function

    ''' <summary>
    ''' Clears this dashboard's workbook cache and each gadget's own cache together.
    ''' </summary>
    Public Sub InvalidateCache()
        _cachedXlsFiles = Nothing
        For Each _gadget In MyGadgets()
            _gadget.InvalidateCache()
        Next
    End Sub

#End Region

#Region "Flyout"

    ''' <summary>
    ''' Leaving
    ''' </summary>
    ''' <param name="args"></param>
    ''' <remarks></remarks>
    Public Overrides Sub OnNavigatedFrom(ByVal args As INavigationArgs)
        ' On leaving, a dashboard with gadgets is saved. The hosting document's command arguments
        ' are then reset to no action and the saved page as ID, so they no longer carry the
        ' original action such as "Create". Failures are only logged.
        Try

            If MyGadgets.Count > 0 Then
                SaveLayout()
                Dim rootPanel As DevExpress.XtraBars.Docking2010.DocumentContainer = TryCast(Me.Parent, DevExpress.XtraBars.Docking2010.DocumentContainer)
                If Not (rootPanel Is Nothing OrElse rootPanel.Document Is Nothing) Then
                    Dim args_ As velvatixCmdArgs = TryCast(rootPanel.Document.Tag, velvatixCmdArgs)
                    If Not args_ Is Nothing Then
                        args_._Action = String.Empty
                        args_.ID = _DDB.DdbPage
                    End If
                End If
            End If
        Catch ex As Exception
            TextLogger.Log(ex)
        End Try

    End Sub


    ''' <summary>
    ''' BeginInvoke defers opening the settings flyout until the current message has been processed,
    ''' so a new dashboard opens its settings once shown.
    ''' </summary>
    Public Overrides Sub OnShow()
        If _DDB.IsNew() Then
            Me.BeginInvoke(New MethodInvoker(AddressOf OpenFlyoutRight))
        End If
    End Sub

    ''' <summary>
    ''' Entering
    ''' </summary>
    ''' <param name="args"></param>
    ''' <remarks></remarks>
    Public Overrides Sub OnNavigatedTo(ByVal args As INavigationArgs)
        ' Customization is switched on each time the view is entered, only in debug or design
        ' mode.
        MyBase.OnNavigatedTo(args)
        ChangeCustomizationMode(velvatixContext.DebugMode OrElse velvatixContext.DesignMode)
    End Sub


    ''' <summary>
    ''' Ids of the gadgets that are PivotGadget instances, in MyGadgets order.
    ''' </summary>
    Public Function GetMyPivotGadgets() As List(Of String)
        Dim ids As New List(Of String)
        For Each _gadget In MyGadgets()
            Dim pg As PivotGadget = TryCast(_gadget, PivotGadget)
            If Not pg Is Nothing Then
                ids.Add(pg.GadgetID)
            End If
        Next
        Return ids
    End Function
    ''' <summary>
    ''' Returns the first pivot gadget whose id equals the argument, or Nothing when there is none.
    ''' </summary>
    Public Function GetPivotGadgetById(ByVal pGadgetId As Object) As PivotGadget
        For Each _gadget In MyGadgets()
            Dim pg As PivotGadget = TryCast(_gadget, PivotGadget)
            If Not pg Is Nothing AndAlso pg.GadgetID = pGadgetId Then
                Return pg
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Ids of the gadgets that are ChartGadget instances, in MyGadgets order.
    ''' </summary>
    Public Function GetMyChartsGadgets() As List(Of String)
        Dim gadgetIDs As New List(Of String)
        For Each _gadget In MyGadgets()
            Dim chartGadget As ChartGadget = TryCast(_gadget, ChartGadget)
            If Not chartGadget Is Nothing Then
                gadgetIDs.Add(chartGadget.GadgetID)
            End If
        Next
        Return gadgetIDs
    End Function

    ''' <summary>
    ''' Returns the first chart gadget whose id equals the argument, or Nothing when there is none.
    ''' </summary>
    Public Function GetChartGadgetById(ByVal pGadgetId As Object) As ChartGadget
        For Each _gadget In MyGadgets()
            Dim cg As ChartGadget = TryCast(_gadget, ChartGadget)
            If Not cg Is Nothing AndAlso cg.GadgetID = pGadgetId Then
                Return cg
            End If
        Next
        Return Nothing
    End Function

#End Region


    ''' <summary>
    ''' Extra menu entries appear only while the customization form is visible and the click hit a
    ''' layout element. Layout items can drop their image or open their gadget's template. Groups
    ''' toggle between setting and removing a caption image, which the combined XML stores through
    ''' SaveLayoutControlGroupCaptionImagesToXML.
    ''' </summary>
    Private Sub root_PopupMenuShowing(sender As Object, e As DevExpress.XtraLayout.PopupMenuShowingEventArgs) Handles root.PopupMenuShowing
        If Not root.CustomizationForm Is Nothing AndAlso root.CustomizationForm.Visible AndAlso Not e.HitInfo.Item Is Nothing Then
            Dim litem As LayoutControlItem = TryCast(e.HitInfo.Item, LayoutControlItem)
            If Not litem Is Nothing Then

                If Not litem.Image Is Nothing Then
                    Dim item As DXMenuItem = New DXMenuItem(SatResourceProxy.ResStr("Hide Image"), Sub() litem.Image = Nothing)
                    item.Image = ResourceProxy.GetImg("miniCancel", Nothing)
                    CType(e.Menu, DXSubMenuItem).Items.Add(item)

                End If
                If Not litem.Control Is Nothing Then
                    Dim gadget As UCGadget = TryCast(litem.Control, UCGadget)
                    If Not gadget Is Nothing AndAlso Not String.IsNullOrEmpty(gadget._template) Then
                        ' The template name travels in the menu item's Tag, and OpenTemplate reads
                        ' it back from the sender.
                        Dim item As DXMenuItem = New DXMenuItem(String.Format(SatResourceProxy.ResStr("Open Template: {0}"), gadget._template), AddressOf OpenTemplate)
                        item.Image = Localization.ResImg_DX("support/template", 16)
                        item.Tag = gadget._template
                        CType(e.Menu, DXSubMenuItem).Items.Add(item)
                    End If
                End If
            Else
                Dim group As LayoutGroup = TryCast(e.HitInfo.Item, LayoutGroup)
                If Not group Is Nothing Then
                    If group.CaptionImage Is Nothing Then
                        Dim item As DXMenuItem = New DXMenuItem(SatResourceProxy.ResStr("Group Image"),
                            Sub()
                                Try
                                    ' A cancelled selection returns Nothing and leaves the current
                                    ' caption image unchanged. Errors raise an alert rather than
                                    ' closing the menu abruptly.
                                    Dim img As Image = AskImageFile.SelectImage()
                                    If img IsNot Nothing Then group.CaptionImage = img
                                Catch ex As Exception
                                    Me.AlertError(ex)
                                End Try
                            End Sub)
                        item.Image = ResourceProxy.GetImg("miniWOE", Nothing)
                        CType(e.Menu, DXSubMenuItem).Items.Add(item)
                    Else
                        Dim item As DXMenuItem = New DXMenuItem(SatResourceProxy.ResStr("Remove Group Image"),
                            Sub()
                                Try
                                    group.CaptionImage = Nothing
                                Catch ex As Exception
                                    Me.AlertError(ex)
                                End Try
                            End Sub)
                        item.Image = ResourceProxy.GetImg("miniCancel", Nothing)
                        CType(e.Menu, DXSubMenuItem).Items.Add(item)
                    End If
                End If

            End If
        End If

    End Sub


    ''' <summary>
    ''' Resolves the template's file name through FlexcelRepository and launches it. Any failure is
    ''' turned into an alert.
    ''' </summary>
    Private Sub OpenTemplate(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Dim tpl As String = Nz(CStr(DirectCast(sender, DXMenuItem).Tag), String.Empty)
            If Not String.IsNullOrEmpty(tpl) Then
                Dim template As String = BO.FlexcelRepository.GetTemplateName(tpl)
                Process_Launcher.Process_Start(template)
            End If
        Catch ex As Exception
            Me.Alert(ex.CreateVelvatixCmdArg)
        End Try

    End Sub

    ''' <summary>
    ''' A tooltip link inside a gadget is handed to that gadget together with the dashboard
    ''' variables. Any other link, or a tooltip with no owner, has its text decorated with the
    ''' dashboard variables before it runs here.
    ''' </summary>
    Protected Overrides Sub ToolTip_HyperlinkCommand(ToolTipOwner As Control, LinkUrl As String)
        If Not ToolTipOwner Is Nothing Then
            Dim parentGadget = ToolTipOwner.GetParent(Of UCGadget)()
            If Not parentGadget Is Nothing Then
                parentGadget.PrepareAndRunCommand(LinkUrl, MyDDB.GetDashboardVariables())
            Else
                Dim cmdArgs As velvatixCmdArgs = velvatixCmdArgs.NewArgsFromURLLink(LinkUrl.DecorateWithDictionary(MyDDB.GetDashboardVariables, False, ""))
                Me.RunURLCommand(cmdArgs)
            End If
        Else
            Dim cmdArgs As velvatixCmdArgs = velvatixCmdArgs.NewArgsFromURLLink(LinkUrl.DecorateWithDictionary(MyDDB.GetDashboardVariables, False, ""))
            Me.RunURLCommand(cmdArgs)
        End If
    End Sub

    ''' <summary>
    ''' The "gadget" key is consulted only when no object is passed: the gadget with that code then
    ''' adds its data source to the arguments. Commands are then dispatched by name, and unmatched
    ''' ones go to the base class.
    ''' </summary>
    Public Overrides Sub RunURLCommand(ByVal cmd As String, ByVal arg As String, Optional ByVal pWindow As String = "", Optional ByVal obj As Object = Nothing)
        Dim args As velvatixCmdArgs = New velvatixCmdArgs(cmd, arg, pWindow, obj)
        Dim gadgetID As String = args.GetValueByKey("gadget", String.Empty)
        If Not obj Is Nothing OrElse String.IsNullOrEmpty(gadgetID) Then

        Else
            Dim gadget As UCGadget = Me.FindGadgetByCode(gadgetID)
            If Not gadget Is Nothing Then
                gadget.AssignDataSourceToCmdArgs(args)
            End If
        End If

        ' This pattern is not anchored, so any command name containing DDB matches and is
        ' forwarded as a new command.
        If cmd.MatchesRegExp("DDB|DDBUI", True) Then
            SendCmd(args, Nothing)
        ElseIf cmd.MatchesRegExp("^select$", True) Then
            Dim value As String = args.GetDefaultParameter.Trim
            ' L1 is split on ";" or "|", blanks are dropped, and items are trimmed. Select adds a
            ' value only once and rejoins the list with "|". For example, "A;B" plus "C" gives
            ' "A|B|C", while "A;B" plus "A" changes nothing.
            Dim selected As List(Of String) = (From str As String In _DDB.L1.Split(CChar(";"), CChar("|")) Where (Not String.IsNullOrEmpty(str)) Select Trim(str)).ToList
            If Not selected.Contains(value) Then
                selected.Add(value)
                Dim str As String = String.Join("|", selected.ToArray)
                SetDDBVariables("L1", str, False)
            End If
        ElseIf cmd.MatchesRegExp("^unselect$", True) Then
            Dim value As String = args.GetDefaultParameter.Trim
            ' Unselect removes the value when present, e.g. "A|B|C" minus "B" gives "A|C"; a
            ' missing value leaves L1 unchanged.
            Dim selected As List(Of String) = (From str As String In _DDB.L1.Split(CChar(";"), CChar("|")) Where (Not String.IsNullOrEmpty(str)) Select Trim(str)).ToList
            If selected.Contains(value) Then
                selected.Remove(value)
                Dim str As String = String.Join("|", selected.ToArray)
                SetDDBVariables("L1", str, False)
            End If
        ElseIf cmd.MatchesRegExp("^unselectall$", True) Then
            ' Clears the whole selection by setting L1 to an empty string.
            SetDDBVariables("L1", String.Empty, False)
        ElseIf cmd.MatchesRegExp("^P10$|^P[0-9]$|^L1$|^Parameter$", True) Then
            Dim dic = args.GetDictionary()
            Dim varName As String = cmd
            If cmd.MatchesRegExp("^Parameter$", True) Then
                varName = dic.GetValueByKey("name", String.Empty)
                If String.IsNullOrEmpty(varName) Then
                    SendMsg("Parameter name is not defined. Syntax : lanletec://parameter?id=defValue&name=ABC")
                    Return
                End If
            End If
            ' With more than one dictionary entry, the value is chosen through a lookup, lookup
            ' set, search or input prompt. Otherwise the default parameter is assigned directly.
            If Not dic Is Nothing AndAlso dic.Count > 1 Then
                Dim value As String = args.GetDefaultParameter
                If dic.ContainsKey("lookup") Then
                    ' A "Date" or "Calendar" lookup opens the date picker; any other lookup name
                    ' opens the value selector.
                    If dic("lookup").MatchesRegExp("^Date$|^Calendar$", True) Then
                        SetDateParameter(dic, value)
                    Else
                        Lookup_SetNonDateParameter(dic, value)
                    End If
                ElseIf dic.ContainsKey("lookupset") Then
                    Lookupset_SetParameter(dic, value)
                ElseIf dic.ContainsKey("search") Then
                    Search_SetParameter(dic, value)
                ElseIf dic.ContainsKey("input") Then
                    ' The input key holds the pattern the entered text must match, and the default
                    ' parameter is offered as the starting text.
                    value = GetUserInputValue.GetStringMatchRegex(dic("input"), "", SatResourceProxy.ResStr("Enter your parameter"), args.GetDefaultParameter)
                    value = Nz(value, args.GetDefaultParameter)
                End If
                ' Any P0–P10 entries carried in the link are set with LazyMode True before the
                ' target variable is set with LazyMode False.
                For Each kvp In dic
                    If kvp.Key.MatchesRegExp("^P10$|^P[0-9]$", True) Then
                        SetDDBVariables(kvp.Key, kvp.Value, True)
                    End If
                Next
                SetDDBVariables(varName, value, False)
            Else
                SetDDBVariables(varName, args.GetDefaultParameter, False)
            End If
        ElseIf cmd.MatchesRegExp("RunCmd", True) Then
            ' An exact command code is run directly unless its status is 1 (closed) or 2
            ' (suspended). The object argument is cast to DataTable, so it must be Nothing or a
            ' DataTable. RefreshAfterRunning triggers RefreshAfterRunCmd.
            Dim groupCode As String = args.GetDefaultParameter.Trim
            Dim dic = args.GetNonEmptyDictionary

            Dim mainCMD As CMDInfo = Nothing
            If CMDInfoList.ContainsCode(groupCode, mainCMD) Then
                If mainCMD.Status = 1 Then
                    SendMsg(SatResourceProxy.ResStr("Selected Command is closed"))
                ElseIf mainCMD.Status = 2 Then
                    SendMsg(SatResourceProxy.ResStr("Selected command is suspended"))
                Else
                    RunUserDefinedCommand(mainCMD, dic, DirectCast(obj, DataTable))
                    If mainCMD.RefreshAfterRunning Then
                        RefreshAfterRunCmd()
                    End If
                End If
                Return
            End If

            ' Without an exact match, the commands for the DDB's type in that group are listed by
            ' id and sequence for the user to pick. A cancelled pick does nothing.
            Dim cmdList As CMDInfoList = CMDInfoList.GetCMDInfoListByObjType(_DDB.GetType.ToClassSchemaName)
            Dim mySubCmds As List(Of CMDInfo) = (From _c As CMDInfo In cmdList Where _c.CmdGroup = groupCode Order By _c.CmdId, _c.CmdSequence).ToList
            If mySubCmds.Count > 0 Then
                Dim _cmdID As String = ValueSelector.SelectID(mySubCmds, SatResourceProxy.ResStr("Please select command"), "", Nothing)
                If Not String.IsNullOrEmpty(_cmdID) Then
                    Dim _c As CMDInfo = CMDInfoList.GetCMDInfoByID(_cmdID)
                    If _c.Status = 1 Then
                        SendMsg(SatResourceProxy.ResStr("Selected Command is closed"))
                    ElseIf _c.Status = 2 Then
                        SendMsg(SatResourceProxy.ResStr("Selected command is suspended"))
                    Else
                        RunUserDefinedCommand(_c, dic, DirectCast(obj, DataTable))
                        If _c.RefreshAfterRunning Then
                            RefreshAfterRunCmd()
                        End If
                    End If

                End If
            Else
                ' An unknown group, with no exact command and no group members, produces a message
                ' naming the code.
                SendMsg("Command {0} not found", groupCode)
            End If
        Else
            MyBase.RunURLCommand(args)
        End If
    End Sub

    ''' <summary>
    ''' With range "1", two dates are picked and joined as "&lt;&lt;from..to", e.g. "&lt;&lt;a..b".
    ''' An empty end date leaves only the start value. Without a range, a single date is picked.
    ''' Either way the default comes from the dictionary.
    ''' </summary>
    Private Shared Sub SetDateParameter(ByVal dic As Dictionary(Of String, String), ByRef selected As String)

        If dic.ContainsKey("range") AndAlso dic("range") = "1" Then
            Dim fromDate As String = String.Empty
            Dim toDate As String = String.Empty
            DateSelector.SelectValues(fromDate, toDate, String.Empty, dic.DefaultValue())
            selected = String.Format("<<{0}..{1}", fromDate, toDate)
            If String.IsNullOrEmpty(toDate) Then
                selected = fromDate
            End If
        Else
            selected = DateSelector.SelectValue(dic.DefaultValue())
        End If
    End Sub

    ''' <summary>
    ''' Collects the "f_" keys as lookup filters with the prefix removed, e.g. "f_Region"="North"
    ''' becomes "Region"="North". Other keys are ignored.
    ''' </summary>
    Private Shared Function ExtractFiltersFromDictionary(ByVal OriginalDic As Dictionary(Of String, String)) As Dictionary(Of String, String)
        Dim filters As New Dictionary(Of String, String)
        For Each kvp In OriginalDic
            If kvp.Key.MatchesRegExp("^f_", True) Then
                filters.Add(Regex.Replace(kvp.Key, "^f_", String.Empty), kvp.Value)
            End If
        Next
        Return filters
    End Function


    ''' <summary>
    ''' A range lookup yields "&lt;&lt;start..end", or just the start value when no end is chosen.
    ''' Otherwise one value is picked from the lookup with the "f_" filters applied.
    ''' </summary>
    Private Shared Sub Lookup_SetNonDateParameter(ByVal dic As Dictionary(Of String, String), ByRef selected As String)

        If dic.ContainsKey("range") AndAlso dic("range") = "1" Then
            Dim start_ As String = String.Empty
            Dim end_ As String = String.Empty
            RangeSelector.SelectRange(dic("lookup"), start_, end_, String.Empty, dic.DefaultValue)
            selected = String.Format("<<{0}..{1}", start_, end_)
            If String.IsNullOrEmpty(end_) Then
                selected = start_
            End If
            Return
        End If

        Dim filters = ExtractFiltersFromDictionary(dic)
        selected = ValueSelector.SelectValue(dic("lookup"), String.Empty, dic.DefaultValue, filters, "")
        selected = Nz(selected, dic.DefaultValue)
    End Sub

    ''' <summary>
    ''' Multi-select over the lookup set. IInfo items contribute their Code and other items their
    ''' text, both trimmed. Two picks A and B give "&lt;&lt;A|B". Cancelling or picking nothing
    ''' gives the dictionary default. A title is shown only when filters exist.
    ''' </summary>
    Private Shared Sub Lookupset_SetParameter(ByVal dic As Dictionary(Of String, String), ByRef selected As String)
        Dim filters = ExtractFiltersFromDictionary(dic)
        Dim objs As List(Of Object) = Nothing
        If filters.Count = 0 Then
            objs = MultiValueSelector.SelectList(dic.Item("lookupset"), "", "", Nothing, "")
        Else
            objs = MultiValueSelector.SelectList(dic.Item("lookupset"), SatResourceProxy.ResStr("Select from the list"), "", filters, "")
        End If
        If Not objs Is Nothing Then
            Dim lst As List(Of String) = New List(Of String)
            For Each o In objs
                If TypeOf o Is IInfo Then
                    lst.Add(DirectCast(o, IInfo).Code.Trim)
                Else
                    lst.Add(o.ToString.Trim)
                End If
            Next
            If lst.Count > 0 Then
                selected = "<<" & String.Join("|", lst.ToArray)
            Else
                selected = dic.DefaultValue
            End If
        Else
            selected = dic.DefaultValue
        End If
    End Sub


    ''' <summary>
    ''' Same as Lookupset_SetParameter but reads the list name from the "search" key.
    ''' </summary>
    Private Shared Sub Search_SetParameter(ByVal dic As Dictionary(Of String, String), ByRef selected As String)
        Dim filters = ExtractFiltersFromDictionary(dic)
        Dim objs As List(Of Object) = Nothing
        If filters.Count = 0 Then
            objs = MultiValueSelector.SelectList(dic.Item("search"), "", "", Nothing, "")
        Else
            objs = MultiValueSelector.SelectList(dic.Item("search"), SatResourceProxy.ResStr("Select from the list"), "", filters, "")
        End If
        If Not objs Is Nothing Then
            Dim lst As List(Of String) = New List(Of String)
            For Each o In objs
                If TypeOf o Is IInfo Then
                    lst.Add(DirectCast(o, IInfo).Code.Trim)
                Else
                    lst.Add(o.ToString.Trim)
                End If
            Next
            If lst.Count > 0 Then
                selected = "<<" & String.Join("|", lst.ToArray)
            Else
                selected = dic.DefaultValue
            End If
        Else
            selected = dic.DefaultValue
        End If
    End Sub

    ''' <summary>
    ''' Runs the base refresh, then refreshes the gadgets that monitor the DDB's dirty variables.
    ''' </summary>
    Public Overrides Sub RefreshUCPart()
        MyBase.RefreshUCPart()
        UpdateGadgets()
        ' As after SetDDBVariables: the next change is compared against a clean set.
        MyDDB._dirtyVariables.Clear()
    End Sub

    ''' <summary>
    ''' Central path for changing a dashboard variable. For L1 every "&lt;&lt;" is removed, e.g.
    ''' "&lt;&lt;A|B" becomes "A|B". UpdateVariables fills the DDB's dirty set, and gadgets are
    ''' refreshed only when something became dirty. The set is then cleared so the next change
    ''' starts from empty.
    ''' </summary>
    Private Sub SetDDBVariables(ByVal variable As String, ByVal Value As String, LazyMode As Boolean)
        If variable.ToUpper.Trim = "L1" AndAlso Not String.IsNullOrEmpty(Value) Then
            Value = Value.Replace("<<", String.Empty)
        End If
        MyDDB.UpdateVariables(variable, Value, LazyMode)
        If MyDDB._dirtyVariables.Count > 0 Then
            UpdateGadgets()
            MyDDB._dirtyVariables.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Always clears the workbook caches. A gadget refreshes only when one of its monitored
    ''' variables is in the dirty set, so an empty set refreshes no gadget. The wait cursor covers
    ''' the loop.
    ''' </summary>
    Public Sub UpdateGadgets()
        InvalidateCache()
        If Not MyDDB._dirtyVariables Is Nothing AndAlso MyDDB._dirtyVariables.Count > 0 Then
            TextLogger.Debug("Dashboard dirty variables: {0}", MyDDB._dirtyVariables.ToArray)
        End If
        Me.Cursor = Cursors.WaitCursor

        For Each gadget As IGadget In MyGadgets()
            Dim variables = gadget.GetMonitoringVariables
            TextLogger.Debug("Gadget {0}({1}) monitors variables: {2}", gadget.GetGadgetType, gadget.GadgetID, variables.ConvertToParameter("", ",", ""))
            Dim update As Boolean = False
            If MyDDB._dirtyVariables.Count > 0 Then
                For Each vr In variables
                    If MyDDB._dirtyVariables.ContainsKey(vr) Then
                        update = True
                        TextLogger.Debug("Gadget {0}({1}) need update", gadget.GetGadgetType, gadget.GadgetID)
                        Exit For
                    End If
                Next
            End If
            If update Then
                gadget.RefreshGadget()
            End If

        Next
        Me.Cursor = Cursors.Arrow
    End Sub

    ''' <summary>
    ''' Matches GadgetCode, not GadgetID, with an exact ordinal comparison. Returns the first match
    ''' as a UCGadget, or Nothing when none matches or the match is not a UCGadget.
    ''' </summary>
    Private Function FindGadgetByCode(ByVal pCode As String) As UCGadget
        Dim myGadgetList As List(Of IGadget) = MyGadgets()
        For Each gadget As IGadget In myGadgetList
            If gadget.GadgetCode.Equals(pCode) Then
                Return TryCast(gadget, UCGadget)
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' The arguments' BO may be a single DataTable, returned as a one-element list, or a list of
    ''' tables, returned as is. Anything else falls back to the dataset factory's sample tables.
    ''' </summary>
    Friend Function GetDashboardDataset() As List(Of DataTable)
        If Not _args.BO Is Nothing Then
            Dim dt As DataTable = TryCast(_args.BO, DataTable)
            If Not dt Is Nothing Then
                Dim lst As New List(Of DataTable)
                lst.Add(dt)
                Return lst
            End If
            Dim Ds As List(Of DataTable) = TryCast(_args.BO, List(Of DataTable))
            If Not Ds Is Nothing Then
                Return Ds
            End If
        End If
        Return DataSetFactory.GetFakeDataset()
    End Function

    ''' <summary>
    ''' When the command needs user input and the user does not provide it, nothing is changed. Each
    ''' P0–P10 or L1 entry is then set as a dashboard variable.
    ''' </summary>
    Protected Overrides Sub AskParameters(ByVal Info As CMDInfo, ByVal params As Dictionary(Of String, String))
        Dim selectedParameters As Dictionary(Of String, String) = params

        If Info.NeedToAskUser Then
            If Not UserProvidedParameters(Info, selectedParameters) Then
                Return
            End If

        End If

        Dim update As Boolean = False
        For Each kvp In selectedParameters
            If kvp.Key.MatchesRegExp("^P10$|^P[0-9]$|^L1$", True) Then
                Dim value As String = kvp.Value
                ' Multi-valued entries without the prefix gain "<<", e.g. "A|B" or "A,B" become
                ' "<<A|B" and "<<A,B". A single value like "A", or one already starting with "<<",
                ' is kept unchanged.
                If kvp.Value.StartsWith("<<") OrElse (Not kvp.Value.Contains("|") AndAlso Not kvp.Value.Contains(",")) Then ' comma for select multi string values
                Else
                    value = "<<" & kvp.Value
                End If
                SetDDBVariables(kvp.Key, value, False)
                update = True
            End If
        Next

        If update Then
            UpdateGadgets()
        End If
    End Sub


    ''' <summary>
    ''' Created once and reused. Content is added only when the panel is empty, and Hidden clears
    ''' it, so each opening shows the part passed in that time. The panel is as wide as the screen's
    ''' working area and as tall as the part.
    ''' </summary>
    Private WithEvents _flyoutCenter As FlyoutPanel
    Private Sub OpenFlyoutCentered(ByVal part As IPopupPart)
        Me.Cursor = Cursors.WaitCursor
        If _flyoutCenter Is Nothing Then
            _flyoutCenter = New FlyoutPanel With {.Name = part.Caption}
            _flyoutCenter.Options.AnchorType = DevExpress.Utils.Win.PopupToolWindowAnchor.Center
            _flyoutCenter.Options.AnimationType = DevExpress.Utils.Win.PopupToolWindowAnimation.Slide
            _flyoutCenter.Options.CloseOnOuterClick = True
            _flyoutCenter.OwnerControl = Me
        End If
        If _flyoutCenter.Controls.Count = 0 Then
            Dim ctrl As Control = TryCast(part, Control)
            If Not ctrl Is Nothing Then

                _flyoutCenter.Controls.Add(ctrl)
                _flyoutCenter.Width = My.Computer.Screen.WorkingArea.Width
                _flyoutCenter.Height = ctrl.Height
                ctrl.Dock = DockStyle.Fill
            End If

        End If
        _flyoutCenter.ShowPopup()
        _flyoutCenter.Focus()
        part.SetFocus()
        Me.Cursor = Cursors.Arrow
    End Sub
    Private Sub _flyoutCenter_Hidden(sender As Object, e As FlyoutPanelEventArgs) Handles _flyoutCenter.Hidden
        _flyoutCenter.Controls.Clear()
    End Sub
    ''' <summary>
    ''' Tints the popup form with the skin's control colour at 0.9 opacity. Exceptions are ignored,
    ''' so styling never blocks the popup.
    ''' </summary>
    Private Sub _flyoutCenter_Showing(sender As Object, e As FlyoutPanelEventArgs) Handles _flyoutCenter.Showing
        Try
            Dim tfo As ToolFormObjectInfo = DirectCast(sender, FlyoutPanel).GetCurrentObjectInfo
            If Not tfo Is Nothing Then
                tfo.Form.BackColor = SkinHelper.GetCommonSkinColor("Control")
                tfo.Form.Opacity = 0.9

            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Settings panel for the dashboard, created once with a DDBSettings for the DDB held at that
    ''' time. Its content is kept between openings, since Hidden does not clear it.
    ''' </summary>
    Private WithEvents _flyoutRight As FlyoutPanel


    Private Sub OpenFlyoutRight()
        Me.Cursor = Cursors.WaitCursor
        If _flyoutRight Is Nothing Then
            _flyoutRight = New FlyoutPanel With {.Name = "Settings"}
            _flyoutRight.Options.AnchorType = DevExpress.Utils.Win.PopupToolWindowAnchor.Right
            _flyoutRight.Options.AnimationType = DevExpress.Utils.Win.PopupToolWindowAnimation.Fade
            _flyoutRight.Options.CloseOnOuterClick = True
            _flyoutRight.OwnerControl = Me

            _flyoutRight.Controls.Add(New DDBSettings(MyDDB))
            _flyoutRight.Width = _flyoutRight.Controls(0).Width
            _flyoutRight.Height = My.Computer.Screen.WorkingArea.Height

        End If

        _flyoutRight.ShowPopup()
        _flyoutRight.Focus()
        Me.Cursor = Cursors.Arrow
    End Sub


    ''' <summary>
    ''' When the settings panel asks for gadget settings, the centred gadget parameter flyout opens.
    ''' Otherwise a layout with gadgets is saved, and the dashboard is refreshed when its parameters
    ''' changed during this opening.
    ''' </summary>
    Private Sub _flyoutRight_Hidden(sender As Object, e As FlyoutPanelEventArgs) Handles _flyoutRight.Hidden
        If _flyoutRight.Controls.Count = 0 Then Return
        Dim ddpara As DDBSettings = TryCast(_flyoutRight.Controls(0), DDBSettings)
        If Not ddpara Is Nothing Then
            If ddpara._CallGadgetSettings Then
                RouteCommand("Para")
            Else
                If MyGadgets.Count > 0 Then
                    SaveLayout()
                End If
                If MyDDB._parametersChanged Then
                    RefreshUCPart()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Resetting _parametersChanged when the panel opens means Hidden sees only changes made during
    ''' this opening. Styling errors are ignored.
    ''' </summary>
    Private Sub _flyoutRight_Showing(sender As Object, e As FlyoutPanelEventArgs) Handles _flyoutRight.Showing
        Try
            MyDDB._parametersChanged = False
            Dim tfo As ToolFormObjectInfo = DirectCast(sender, FlyoutPanel).GetCurrentObjectInfo
            If Not tfo Is Nothing Then
                tfo.Form.BackColor = DXSystemColors.Window
                tfo.Form.Opacity = 0.9
            End If
        Catch ex As Exception
        End Try
    End Sub

End Class

End Namespace
