Imports DevExpress.XtraBars.Docking2010.Views
Imports DevExpress.XtraBars.Docking2010.Views.WindowsUI
Imports velvatix.BO
Imports velvatix.Helper
Imports velvatix.BO.DM
Imports velvatix.UI.Extensions
Imports velvatix.UsrMan
Imports System.Text.RegularExpressions
Imports DevExpress.XtraEditors
Imports DevExpress.Utils
Imports DevExpress.Utils.Win

Partial Public Class UCBase
    Inherits DevExpress.XtraEditors.XtraUserControl
    Implements ISupportNavigation

    ''' <summary>
    ''' When False, UpdateActions merges buttons into the WindowsUI content container. When True, it
    ''' takes the floating path, and a Close with no content container is sent to the host under
    ''' this part's own Name.
    ''' </summary>
    Public _floatMode As Boolean

    ''' <summary>
    ''' Starts True and is cleared only by OnNavigatedTo, when the navigation source is named
    ''' "HomeTiles".
    ''' </summary>
    Protected _pinable As Boolean = True

    ''' <summary>
    ''' Holds the arguments given to the second constructor, and stays Nothing with the designer
    ''' constructor. GetPartDictionary, MyVariableByName and RunFormFlaggingAfterPosting all read
    ''' it, so a part built without arguments starts with an empty dictionary and falls back to
    ''' default values.
    ''' </summary>
    Protected _args As velvatixCmdArgs
    Protected _SaveLayoutOnClose As Boolean = True
    ''' <summary>
    ''' Value returned by the overridable KeepUC, True by default.
    ''' </summary>
    Public _keepUC As Boolean = True
    ''' <summary>
    ''' Set to True by RouteCommand before the host is asked to close the part, so code that runs
    ''' while the close is in progress can see that closing has started.
    ''' </summary>
    Public _isClosing As Boolean = False
    ''' <summary>
    ''' Backing field for SecurityKey. CanExcecute prefixes command names with it, and isPermited
    ''' treats an empty key as unrestricted.
    ''' </summary>
    Private _securityKey As String = String.Empty
    ''' <summary>
    ''' When a subclass sets this, GetLayoutCode uses it together with the leaf of the type name.
    ''' That code names both the stored layout and the variables file.
    ''' </summary>
    Protected _layoutCode As String = String.Empty

    ''' <summary>
    ''' Set only through WireUpTo. SendCmd, SendMsg and Alert all check it for Nothing, so a part
    ''' that was never wired drops its commands and messages without error.
    ''' </summary>
    Private _host As IContainerHost

    Protected _refreshWhenActive As Boolean

    ''' <summary>
    ''' Validate_UpdateBO compares this with PartStages.Amend to decide whether template validation
    ''' runs for target types other than the journal and movement types.
    ''' </summary>
    Private _uiStage As PartStages

    ''' <summary>
    ''' Designer constructor; _args stays Nothing here.
    ''' </summary>
    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.

    End Sub


    ''' <summary>
    ''' The arguments are stored before InitializeComponent runs, so they are already in place for
    ''' any member that the component setup reaches.
    ''' </summary>
    Public Sub New(Args As velvatixCmdArgs)
        'This constructor added for developers 
        _args = Args
        ' This call is required by the designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' The handler is Shared and the flag is Shared, so it is attached to the default tooltip
    ''' controller once for all parts. Attaching it on every Load would run the link command once
    ''' per loaded part.
    ''' </summary>
    Private Sub UCBase_Load(sender As Object, e As EventArgs) Handles Me.Load
        If Not _tooltipsHooked Then
            AddHandler ToolTipController.DefaultController.HyperlinkClick, AddressOf DefaultTooltipController_HyperlinkClick
            _tooltipsHooked = True
        End If
    End Sub

    ''' <summary>
    ''' Shared across every UCBase instance; set once by the first Load.
    ''' </summary>
    Private Shared _tooltipsHooked As Boolean

#Region " Action Methods "
    ''' <summary>
    ''' The action's CanExecute and Execute lambdas both capture ActionName and call the overridable
    ''' CanExcecute and RouteCommand, so subclasses add behaviour by overriding those two methods
    ''' rather than by wiring actions. Both lambdas are evaluated each time the view queries or runs
    ''' the action, not when the action is built.
    ''' </summary>
    Protected Function NewDocumentAction(ActionName As String, Optional pCaption As String = "", Optional IconId As String = "", Optional isize32or16 As Byte = 32) As DocumentAction
        Dim pDoc As DocumentAction
        Dim imgS As Image
        ' A caption of "-" means no caption at all, and an empty caption is replaced by the
        ' localized text of ActionName. For example, ("Close", "-") shows an icon only, while
        ' ("Refresh", "") shows the resource text for "Refresh".
        If pCaption = "-" Then pCaption = "" Else If String.IsNullOrEmpty(pCaption) Then pCaption = SatResourceProxy.ResStr(ActionName)
        imgS = Nothing

        IconId = Nz(IconId, ActionName)
        ' An IconId that contains "/" is a DevExpress image path (such as "print/print") and is
        ' loaded gray at size 32 or 16. Any other IconId is looked up in the resource proxy.
        If Not String.IsNullOrEmpty(IconId) Then
            If IconId.Contains("/") Then
                imgS = CType(Localization.ResImg_DX_Gray(IconId, isize32or16), Image)
            Else
                ' A leading "act_" is removed first. For example, "act_Save" becomes "Save", then
                ' "monoSave" is tried and, if it is Nothing, "Save".
                If IconId.StartsWith("act_") Then
                    IconId = Regex.Replace(IconId, "^act_", String.Empty)
                End If
                If IconId.StartsWith("mono") Then
                    imgS = velvatix.BO.ResourceProxy.GetImg(IconId, Nothing)
                Else
                    imgS = velvatix.BO.ResourceProxy.GetImg("mono" & IconId, Nothing)
                    If imgS Is Nothing Then imgS = velvatix.BO.ResourceProxy.GetImg(IconId, Nothing)
                End If
            End If
            ' Fallback image used when every lookup returned Nothing. It sits inside the non-empty
            ' IconId branch, so an action whose IconId is empty keeps no image.
            If imgS Is Nothing Then imgS = velvatix.BO.ResourceProxy.GetImg("monoFormAction", Nothing)

        End If
        pDoc = New DocumentAction(Function() CanExcecute(ActionName), Sub() RouteCommand(ActionName))
        pDoc.Caption = pCaption
        pDoc.Image = imgS
        ' The description is always the localized ActionName, even when the caption was suppressed
        ' with "-", so icon-only actions still carry text.
        pDoc.Description = SatResourceProxy.ResStr(ActionName)

        Return pDoc
    End Function
    ''' <summary>
    ''' Builds a container button with the same caption rules and icon lookup as NewDocumentAction,
    ''' except that "act_" is not stripped and there is no "monoFormAction" fallback. It also sets
    ''' the edge, the action type and a behaviour that hides the action bar after a click.
    ''' </summary>
    Protected Function NewDelegateAction(pPlace As DevExpress.XtraBars.Docking2010.Views.WindowsUI.ActionEdge, pType As DevExpress.XtraBars.Docking2010.Views.WindowsUI.ActionType, ActionName As String, Optional pCaption As String = "", Optional IconId As String = "", Optional isize32or16 As Byte = 32) As DevExpress.XtraBars.Docking2010.Views.WindowsUI.DelegateAction
        Dim pDoc As DevExpress.XtraBars.Docking2010.Views.WindowsUI.DelegateAction
        Dim imgS As Image
        If pCaption = "-" Then pCaption = "" Else If String.IsNullOrEmpty(pCaption) Then pCaption = SatResourceProxy.ResStr(ActionName)
        imgS = Nothing

        IconId = Nz(IconId, ActionName)
        If Not String.IsNullOrEmpty(IconId) Then
            If IconId.Contains("/") Then
                imgS = CType(Localization.ResImg_DX_Gray(IconId, isize32or16), Image)
            ElseIf IconId.StartsWith("mono") Then
                imgS = velvatix.BO.ResourceProxy.GetImg(IconId, Nothing)
            Else
                imgS = velvatix.BO.ResourceProxy.GetImg("mono" & IconId, Nothing)
                If imgS Is Nothing Then
                    imgS = velvatix.BO.ResourceProxy.GetImg(IconId, Nothing)
                End If
            End If
        End If
        ' As with document actions, enablement and execution are routed by name through
        ' CanExcecute and RouteCommand.
        pDoc = New DevExpress.XtraBars.Docking2010.Views.WindowsUI.DelegateAction(Function() CanExcecute(ActionName), Sub() RouteCommand(ActionName))
        pDoc.Edge = pPlace
        pDoc.Type = pType
        pDoc.Caption = pCaption
        pDoc.Image = imgS
        pDoc.Description = SatResourceProxy.ResStr(ActionName)
        pDoc.Behavior = ActionBehavior.HideBarOnClick
        Return pDoc
    End Function

    ''' <summary>
    ''' The default document action list holds only a captionless Close. Subclasses override this to
    ''' add their own actions, usually built with NewDocumentAction.
    ''' </summary>
    Public Overridable Function MyActions() As List(Of DevExpress.XtraBars.Docking2010.Views.WindowsUI.DocumentAction)
        Dim rtnValue As New List(Of DevExpress.XtraBars.Docking2010.Views.WindowsUI.DocumentAction)

        rtnValue.Add(NewDocumentAction("Close", "-", "", 32))
        Return rtnValue
    End Function

    ''' <summary>
    ''' Refresh takes its icon from its name, while Setup and Print use DevExpress image paths.
    ''' Refresh and Print are always allowed by CanExcecute. Setup depends on the permission
    ''' "SecurityKey.Setup", and the base RouteCommand answers Setup and Print with the
    ''' not-available alert unless a subclass handles them.
    ''' </summary>
    Public Overridable Function MyContentContainerActions() As List(Of DevExpress.XtraBars.Docking2010.Views.WindowsUI.DelegateAction)
        Dim rtnValue As New List(Of DevExpress.XtraBars.Docking2010.Views.WindowsUI.DelegateAction)
        rtnValue.Add(NewDelegateAction(ActionEdge.Right, ActionType.Context, "Refresh", "", "", 32))
        rtnValue.Add(NewDelegateAction(ActionEdge.Right, ActionType.Navigation, "Setup", String.Empty, "edit/customization", 32))
        rtnValue.Add(NewDelegateAction(ActionEdge.Right, ActionType.Navigation, "Print", String.Empty, "print/print", 32))

        Return rtnValue
    End Function
    ''' <summary>
    ''' Chooses the merge path by _floatMode.
    ''' </summary>
    Protected Sub UpdateActions(list As List(Of DevExpress.XtraBars.Docking2010.Views.WindowsUI.DocumentAction))

        If _floatMode = False Then
            UpdateActions_WindowUIMode(list)
        Else
            UpdateActions_FloatingMode(list)
        End If

    End Sub

    ''' <summary>
    ''' Finds this part's container and re-merges the given actions into its button collection. The
    ''' collection's Unmerge and Merge methods are non-public, so they are reached by reflection. If
    ''' a method of that name and binding is not found, GetMethod returns Nothing and the Invoke
    ''' call throws.
    ''' </summary>
    Private Sub UpdateActions_WindowUIMode(list As List(Of DevExpress.XtraBars.Docking2010.Views.WindowsUI.DocumentAction))
        Dim Container As DevExpress.XtraBars.Docking2010.Views.WindowsUI.IContentContainer = Me.GetMyContentContainer
        Dim cnt As DevExpress.XtraBars.Docking2010.Views.WindowsUI.BaseContentContainer = TryCast(Container, DevExpress.XtraBars.Docking2010.Views.WindowsUI.BaseContentContainer)

        If cnt IsNot Nothing Then
            ' Unmerging and then merging the same list inside BeginUpdate/EndUpdate removes the
            ' earlier copies and adds the actions again, so the buttons are rebuilt with a single
            ' repaint instead of being duplicated.
            cnt.Buttons.BeginUpdate()
            Dim mi As System.Reflection.MethodInfo = GetType(DevExpress.XtraBars.Docking2010.Views.WindowsUI.ContentContainerButtonCollection).GetMethod("Unmerge", System.Reflection.BindingFlags.NonPublic Or System.Reflection.BindingFlags.Instance)
            mi.Invoke(cnt.Buttons, New Object() {list})
            Dim mi2 As System.Reflection.MethodInfo = GetType(DevExpress.XtraBars.Docking2010.Views.WindowsUI.ContentContainerButtonCollection).GetMethod("Merge", System.Reflection.BindingFlags.NonPublic Or System.Reflection.BindingFlags.Instance)
            mi2.Invoke(cnt.Buttons, New Object() {list})
            cnt.Buttons.EndUpdate()
        Else
            ' A TileContainer is tried only when the container is not a BaseContentContainer. It
            ' receives the same unmerge, merge and repaint sequence on its own button collection.
            Dim Tile As DevExpress.XtraBars.Docking2010.Views.WindowsUI.TileContainer = TryCast(Container, DevExpress.XtraBars.Docking2010.Views.WindowsUI.TileContainer)
            If Tile IsNot Nothing Then
                Tile.Buttons.BeginUpdate()
                Dim mi As System.Reflection.MethodInfo = GetType(DevExpress.XtraBars.Docking2010.Views.WindowsUI.ContentContainerButtonCollection).GetMethod("Unmerge", System.Reflection.BindingFlags.NonPublic Or System.Reflection.BindingFlags.Instance)
                mi.Invoke(Tile.Buttons, New Object() {list})
                Dim mi2 As System.Reflection.MethodInfo = GetType(DevExpress.XtraBars.Docking2010.Views.WindowsUI.ContentContainerButtonCollection).GetMethod("Merge", System.Reflection.BindingFlags.NonPublic Or System.Reflection.BindingFlags.Instance)
                mi2.Invoke(Tile.Buttons, New Object() {list})
                Tile.Buttons.EndUpdate()
            End If
        End If
    End Sub
    Private Sub UpdateActions_FloatingMode(list As List(Of DevExpress.XtraBars.Docking2010.Views.WindowsUI.DocumentAction))

    End Sub
    ''' <summary>
    ''' The listed commands are allowed for everyone. Any other command needs the permission
    ''' "SecurityKey.cmd"; for example, SecurityKey "Sales.Orders" and cmd "Delete" check
    ''' "Sales.Orders.Delete".
    ''' </summary>
    Protected Overridable Function CanExcecute(cmd As String) As Boolean
        Select Case cmd
            Case "Refresh", "cmnResetLayout", "Template", "Excel", "Pdf", "Preview", "Print", "Close"
                Return True
        End Select
        Return Permission.isPermited(String.Format("{0}.{1}", SecurityKey, cmd))
    End Function

    'Launch action from shorcut
    Public Sub LaunchAction(ShortCut As String)
        ' The shortcut is first mapped to an action name by the overridable ShortCut2Action, which
        ' by default returns it unchanged. A denied action produces a message, not an exception.
        Dim Action As String = ShortCut2Action(ShortCut)
        If CanExcecute(Action) Then
            RouteCommand(Action)
        Else
            SendMsg("Command {0} is not accessible", Action)
        End If
    End Sub

    ''' <summary>
    ''' The base version handles only Close/Exit and Refresh, and every other name ends in the
    ''' not-available alert. Overrides should handle their own commands and pass the rest to MyBase.
    ''' Any exception from handling becomes a host alert instead of propagating.
    ''' </summary>
    Protected Overridable Sub RouteCommand(cmd As String)
        'Application Level command
        Try
            Select Case cmd
                Case "Close", "Exit"
                    _isClosing = True
                    ' Inside a WindowsUI view, the host is asked to close the container by its
                    ' Name. In floating mode it is asked to close this part by the part's Name.
                    ' When neither case applies, only the _isClosing flag changes.
                    Dim dc As DevExpress.XtraBars.Docking2010.Views.WindowsUI.IContentContainer = GetMyContentContainer()
                    If dc IsNot Nothing Then
                        _host.LaunchCmd(New velvatixCmdArgs("Close", dc.Name), Nothing)
                    ElseIf _floatMode AndAlso _host IsNot Nothing Then
                        _host.LaunchCmd(New velvatixCmdArgs("Close", Name), Nothing)
                    End If
                Case "Refresh"
                    ' Goes through the overridable RefreshUCPart, so a subclass refresh runs for
                    ' the Refresh action too.
                    RefreshUCPart()
                Case Else
                    Alert(velvatixCmdArgs.NewTextAlert("Action '{0}' is not available for: {1}", cmd, PartTitle))
            End Select

        Catch ex As Exception
            SendMsg(ex)

        End Try

    End Sub
    ''' <summary>
    ''' Closing from code takes the same path as the Close action, including setting _isClosing.
    ''' </summary>
    Protected Sub Close()
        RouteCommand("Close")
    End Sub
    Public Overridable Function KeepUC() As Boolean
        Return _keepUC
    End Function
#End Region

#Region " =Abstract "

    Public Overridable Sub OnShow()
        'Do nothing default implementation. Usefull when we reuse UC with the selection is changed. Ex the OnNavigatedTo 
        'However it worth considering implementing it where needed.
    End Sub

    ''' <summary>
    ''' The base refresh only copies PartTitle into the container caption. An override that does not
    ''' call MyBase also loses this caption update.
    ''' </summary>
    Public Overridable Sub RefreshUCPart()
        Dim Container As DevExpress.XtraBars.Docking2010.Views.WindowsUI.IContentContainer = Me.GetMyContentContainer
        If Container IsNot Nothing Then Container.Caption = PartTitle
    End Sub
    ''' <summary>
    ''' The default identity is the type name, so Equals treats any two instances of the same class
    ''' as the same part unless a subclass returns an id specific to each instance.
    ''' </summary>
    Public Overridable Function GetIdValue() As Object
        Return Me.GetType.ToString

    End Function

    ''' <summary>
    ''' At design time this is reference equality. At run time two parts are equal only when their
    ''' runtime types are exactly the same and their id values are equal. A subclass instance never
    ''' equals a base-class instance, and a Nothing id on this side makes the result False.
    ''' </summary>
    Public Overrides Function Equals(obj As Object) As Boolean
        Dim InstanceId As Object
        If Me.DesignMode Then
            Return MyBase.Equals(obj)
        Else
            InstanceId = GetIdValue()
            'Do not we check for id value, we end up with a form that can not be closed.
            If obj IsNot Nothing AndAlso Me.GetType.Equals(obj.GetType) AndAlso InstanceId IsNot Nothing Then
                ' The other part's id is compared against this part's id using the other id's
                ' Equals. For example, two instances whose GetIdValue returns "Order 17" compare
                ' equal.
                Return CType(obj, UCBase).GetIdValue.Equals(InstanceId)
            Else
                Return False
            End If
        End If
    End Function
    ''' <summary>
    ''' Lists and other controls that display the part through ToString show its title.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return PartTitle
    End Function

    ''' <summary>
    ''' Default title used until a subclass overrides it. It also becomes the container caption in
    ''' RefreshUCPart and is named in the not-available alert.
    ''' </summary>
    Public Overridable ReadOnly Property PartTitle() As String
        Get
            Return "Lanletec Base Control"
        End Get
    End Property

    Public Overridable Property SecurityKey As String
        Get
            Return _securityKey
        End Get
        Set(value As String)
            _securityKey = value
        End Set
    End Property
    ''' <summary>
    ''' An empty SecurityKey means the part is not restricted; otherwise the whole key is checked as
    ''' a single permission.
    ''' </summary>
    Public Overridable Function isPermited() As Boolean
        If String.IsNullOrEmpty(SecurityKey) Then Return True
        Return Permission.isPermited(SecurityKey)
    End Function
    ''' <summary>
    ''' Identity mapping; subclasses override it to translate keyboard shortcuts before LaunchAction
    ''' checks permission.
    ''' </summary>
    Public Overridable Function ShortCut2Action(pShortCut As String) As String
        Return pShortCut
    End Function

#End Region

#Region " Layout "
    ''' <summary>
    ''' ResetLayout and GetVariablesFileName both use this value, so changing it changes which
    ''' stored layout is reset and which variables file is read and written.
    ''' </summary>
    Protected Overridable ReadOnly Property GetLayoutCode() As String
        Get
            Return Nz(_layoutCode, Me.GetType.ToString.Leaf)
        End Get
    End Property
    ''' <summary>
    ''' Empty hook; OnNavigatedFrom calls it each time the user navigates away from the part.
    ''' </summary>
    Public Overridable Sub SaveLayout()
    End Sub
    Protected Overridable Sub RestoreLayout()
    End Sub
    ''' <summary>
    ''' Asks the layout repository to reset the layout stored under GetLayoutCode. Failures are
    ''' reported to the host rather than thrown.
    ''' </summary>
    Public Overridable Sub ResetLayout()
        Try
            Dim repo As New BO.LayoutRepository
            repo.ResetLayout(GetLayoutCode)

        Catch ex As Exception
            SendMsg(ex)
        End Try

    End Sub
#End Region


    ''' <summary>
    ''' The one route for sending commands to the host. The optional FormClosingHandler runs when
    ''' the form opened by the command closes, which is how RefreshUICallBack refreshes a part after
    ''' a launched form is dismissed.
    ''' </summary>
    Public Sub SendCmd(cmdArg As Helper.velvatixCmdArgs, Optional FormClosingHandler As FormClosingEventHandler = Nothing)
        If _host IsNot Nothing Then _host.LaunchCmd(cmdArg, FormClosingHandler)
    End Sub


    ''' <summary>
    ''' A Nothing host is ignored, so once wired a part cannot be unwired through this method.
    ''' </summary>
    Public Sub WireUpTo(host As IContainerHost)
        If host Is Nothing Then Return
        _host = host
    End Sub

    ''' <summary>
    ''' Converts the exception into alert arguments for the host; without a host the exception is
    ''' dropped silently.
    ''' </summary>
    Public Sub SendMsg(ex As System.Exception)
        If _host IsNot Nothing Then
            _host.Alert(ex.CreateVelvatixCmdArg)
        End If
    End Sub
    ''' <summary>
    ''' Format-style message. For example, ("Command {0} is not accessible", "Delete") alerts
    ''' "Command Delete is not accessible".
    ''' </summary>
    Public Sub SendMsg(format As String, ByVal ParamArray params() As Object)
        If _host IsNot Nothing Then
            _host.Alert(velvatixCmdArgs.NewTextAlert(format, params))
        End If
    End Sub

    Public Sub Alert(Args As velvatixCmdArgs)
        If _host IsNot Nothing Then
            _host.Alert(Args)
        End If
    End Sub

    ''' <summary>
    ''' Returns a container only when the part is hosted directly as a document, meaning its Parent
    ''' is a DocumentContainer and the manager has a WindowsUI view. Floating parts and parts inside
    ''' other controls get Nothing.
    ''' </summary>
    Protected Function GetMyContentContainer() As DevExpress.XtraBars.Docking2010.Views.WindowsUI.IContentContainer
        Dim pDocCnt As DevExpress.XtraBars.Docking2010.DocumentContainer = TryCast(Me.Parent, DevExpress.XtraBars.Docking2010.DocumentContainer)
        If pDocCnt Is Nothing Then Return Nothing

        If pDocCnt.Document.Manager.View IsNot Nothing Then
            ' If the manager's view is not a WindowsUIView, the TryCast gives Nothing and
            ' GetPageContainer returns Nothing.
            Return GetPageContainer(TryCast(pDocCnt.Document.Manager.View, DevExpress.XtraBars.Docking2010.Views.WindowsUI.WindowsUIView), Me)
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Scans the view's content containers in order and returns the first match. A Page matches
    ''' when its document's control is this part, and a DocumentGroup matches when any of its
    ''' documents holds it. Matching uses Equals, and UCBase overrides Equals, so another part of
    ''' the same type with an equal id can also match.
    ''' </summary>
    Private Shared Function GetPageContainer(view As DevExpress.XtraBars.Docking2010.Views.WindowsUI.WindowsUIView, ctr As Control) As DevExpress.XtraBars.Docking2010.Views.WindowsUI.IContentContainer
        If view Is Nothing OrElse ctr Is Nothing Then
            Return Nothing
        End If

        For index As Integer = 0 To view.ContentContainers.Count - 1
            Dim cc As DevExpress.XtraBars.Docking2010.Views.WindowsUI.IContentContainer = view.ContentContainers(index)

            If TypeOf cc Is DevExpress.XtraBars.Docking2010.Views.WindowsUI.Page Then
                Dim page As DevExpress.XtraBars.Docking2010.Views.WindowsUI.Page = TryCast(cc, DevExpress.XtraBars.Docking2010.Views.WindowsUI.Page)

                If page.Document IsNot Nothing AndAlso page.Document.Control IsNot Nothing AndAlso page.Document.Control.Equals(ctr) Then
                    Return page
                End If
            ElseIf TypeOf cc Is DevExpress.XtraBars.Docking2010.Views.WindowsUI.DocumentGroup Then
                Dim documentGroup As DevExpress.XtraBars.Docking2010.Views.WindowsUI.DocumentGroup = TryCast(cc, DevExpress.XtraBars.Docking2010.Views.WindowsUI.DocumentGroup)

                For Each document As DevExpress.XtraBars.Docking2010.Views.WindowsUI.Document In documentGroup.Items

                    If ctr.Equals(document.Control) Then
                        Return documentGroup
                    End If
                Next
            End If
        Next

        Return Nothing
    End Function

    ''' <summary>
    ''' An empty template only produces a message and returns before the cursor changes. A Nothing
    ''' data list is replaced by the fake dataset so the template can still render. "Word" produces
    ''' an RTF file with a file alert. Any other cmd renders a FlexCel workbook in memory and hands
    ''' cmd to OutputXls. The SaveTemplateID hook then records the template.
    ''' </summary>
    Protected Sub FlexcelOuput_WithData(data As List(Of DataTable), template As String, cmd As String, Optional vars As Dictionary(Of String, String) = Nothing)
        If String.IsNullOrEmpty(template) Then
            SendMsg(SatResourceProxy.ResStr("Template is empty"))
            Return
        End If
        Me.Cursor = Cursors.WaitCursor

        If data Is Nothing Then data = DataSetFactory.GetFakeDataset()
        If cmd = "Word" Then
            Dim docName As String = RtfReporter.CreateReportFile(data, template, vars)
            Alert(velvatixCmdArgs.NewFileAlert(docName))
        Else
            Dim xls As FlexCel.XlsAdapter.XlsFile = New FlexCel.XlsAdapter.XlsFile(True)
            FlexelReporter.CreateReportInMemory(xls, data, template, vars)
            xls.OutputXls(Me, template, "", cmd)
        End If
        SaveTemplateID(template)
        Me.Cursor = Cursors.Arrow
    End Sub

    ''' <summary>
    ''' Empty hook called after each FlexCel or RTF output, so subclasses can remember the last
    ''' template used.
    ''' </summary>
    Protected Overridable Sub SaveTemplateID(templateId As String)

    End Sub


#Region "Pinable"

    ''' <summary>
    ''' Order on leaving: output arguments are set first, then the layout is saved, then the part
    ''' variables are written to their file.
    ''' </summary>
    Public Overridable Sub OnNavigatedFrom(args As INavigationArgs) Implements ISupportNavigation.OnNavigatedFrom
        SetOutputArgs()
        SaveLayout()
        SaveVariables()
    End Sub

    Public Overridable Sub OnNavigatedTo(args As INavigationArgs) Implements ISupportNavigation.OnNavigatedTo
        ' A part reached from the "HomeTiles" page becomes non-pinnable. The name comparison is
        ' case-sensitive, because String.Equals is used without options.
        If args.Source IsNot Nothing AndAlso args.Source.Name.Equals("HomeTiles") Then _pinable = False
    End Sub

#End Region

#Region "Hyperlink tooltip event"

    ''' <summary>
    ''' Because the handler is Shared and registered once, it has to find the owning part itself
    ''' from the tooltip's active control. Links from tooltips whose control has no UCBase ancestor
    ''' do nothing.
    ''' </summary>
    Private Shared Sub DefaultTooltipController_HyperlinkClick(sender As Object, e As HyperlinkClickEventArgs)
        Dim uc As Control = TryCast(DirectCast(sender, ToolTipController).ActiveObject, Control)
        ' The one shared handler runs the link in the part that holds the tooltip's control.
        Dim part As UCBase = uc.GetParent(Of UCBase)()
        If part IsNot Nothing Then part.ToolTip_HyperlinkCommand(uc, e.Link)
    End Sub

    ''' <summary>
    ''' The link text is first passed through DecorateWithDictionary with GetPartDictionary, which
    ''' holds this part's non-empty arguments merged with its variables. The result is parsed into
    ''' command arguments and dispatched like any other URL command.
    ''' </summary>
    Protected Overridable Sub ToolTip_HyperlinkCommand(ToolTipOwner As Control, LinkUrl As String)
        Dim Args As velvatixCmdArgs = velvatixCmdArgs.NewArgsFromURLLink(LinkUrl.DecorateWithDictionary(GetPartDictionary))
        RunURLCommand(Args)
    End Sub

#End Region

#Region "Comming From Other Parts"


    ''' <summary>
    ''' True from KeepEditingStatus until ResumeEditingStatus, while an editor waits for a value to
    ''' come back from another part.
    ''' </summary>
    Public _IsWaitingOtherParts As Boolean

    ''' <summary>
    ''' The editor that will receive the value from another part; cleared by ResumeEditingStatus.
    ''' </summary>
    Dim _currentEditor As IpbsEditor = Nothing

    ''' <summary>
    ''' Records which editor asked for a value from another part before that part is opened.
    ''' </summary>
    Friend Sub KeepEditingStatus(pCurrentEditor As IpbsEditor)

        _IsWaitingOtherParts = True
        _currentEditor = pCurrentEditor

    End Sub
    ''' <summary>
    ''' The editor gets focus back first. Its Value is replaced only when a non-empty value came
    ''' back, so an empty return leaves what the user had. The stored editor is then forgotten, so
    ''' each KeepEditingStatus gets one resume.
    ''' </summary>
    Friend Sub ResumeEditingStatus(ReturnValue As String)
        _IsWaitingOtherParts = False
        Dim c As Control = TryCast(_currentEditor, Control)
        If c IsNot Nothing Then c.Focus()

        If Not String.IsNullOrEmpty(ReturnValue) Then
            _currentEditor.Value = ReturnValue
        End If
        _currentEditor = Nothing

    End Sub
#End Region


#Region "Imported FileName"

    ''' <summary>
    ''' Path of the file imported by the part. While it is empty, the three after-saving file
    ''' helpers do nothing.
    ''' </summary>
    Protected _IFileName As String = String.Empty
    ''' <summary>
    ''' Value written as TransType on each document link created by AttacheImportFileAfterSaving;
    ''' empty unless overridden.
    ''' </summary>
    Protected Overridable Function GetAttachmentDocType() As String
        Return String.Empty
    End Function
    ''' <summary>
    ''' Moves the imported file into the backup folder under a name made from its FileName plus "_"
    ''' and the current time, and overwrites any backup with the same name. A file that no longer
    ''' exists is skipped.
    ''' </summary>
    Protected Sub DeleteImportFileAfterSaving()
        If Not String.IsNullOrEmpty(_IFileName) Then
            With My.Computer.FileSystem
                Dim backupFile As String = .CombinePath(FileRepository.GetBackupFolder, _IFileName.FileName & "_" & Now.ToDateTimeString)
                If .FileExists(_IFileName) Then
                    .MoveFile(_IFileName, backupFile, True)
                End If
            End With
        End If
    End Sub

    ''' <summary>
    ''' Renames the file in its own folder: RenameFile takes only the new name, built from
    ''' ShortFileName, "_Imported_at_", the current time, "." and the Leaf of the path.
    ''' </summary>
    Protected Sub RenameImportFileAfterSaving()
        If Not String.IsNullOrEmpty(_IFileName) Then
            With My.Computer.FileSystem
                If .FileExists(_IFileName) Then
                    .RenameFile(_IFileName, $"{_IFileName.ShortFileName}_Imported_at_{Now.ToDateTimeString}.{_IFileName.Leaf}")
                End If
            End With
        End If
    End Sub

    ''' <summary>
    ''' Submits the file to document storage using the Overwrite and ClearSource settings, then
    ''' creates one saved link per non-empty reference with this part's attachment type. A failure
    ''' while linking is logged, and the file is renamed in place instead. Exceptions from
    ''' SubmitFile itself are outside the Try and reach the caller.
    ''' </summary>
    Protected Sub AttacheImportFileAfterSaving(Refs As List(Of String))
        If Not String.IsNullOrEmpty(_IFileName) Then
            With My.Computer.FileSystem
                '1. Submit new file
                If .FileExists(_IFileName) Then
                    ' Both flags come from GetDMDInfo, which is called once for each flag.
                    Dim Overwite As Boolean = DMD.GetDMDInfo.Overwrite
                    Dim ClearSource As Boolean = DMD.GetDMDInfo.ClearSource
                    Dim docId As Integer = DOC.SubmitFile(_IFileName, Overwite, ClearSource)
                    Try
                        If docId > 0 Then TextLogger.Log(SatResourceProxy.ResStr("File {0} has been submitted to storage location"), _IFileName)
                        '2. Attach file to referece
                        For Each ref As String In Refs
                            If Not String.IsNullOrEmpty(ref) Then
                                Dim docLink As DOL = DOL.NewDOL(True)
                                docLink.Reference = ref
                                docLink.TransType = GetAttachmentDocType()
                                docLink.DocId = docId
                                docLink.ApplyEdit()
                                docLink.Save()
                                TextLogger.Log(SatResourceProxy.ResStr("File {0} has been linked to {1}"), _IFileName, ref)
                            End If
                        Next

                    Catch ex As Exception
                        ' Fallback once storage or linking fails: the file is renamed so it is not
                        ' picked up as new again.
                        TextLogger.Log(SatResourceProxy.ResStr("Submittion file {0} failed. Renaming file instead"), _IFileName)
                        TextLogger.Log(ex)
                        RenameImportFileAfterSaving()
                    End Try
                End If
            End With
        End If
    End Sub

    ''' <summary>
    ''' Async Sub, so callers cannot await it or catch its errors. The work runs on a thread-pool
    ''' thread, and the shown body touches only files, storage and the log, not controls.
    ''' </summary>
    Protected Async Sub AttacheImportFileAfterSavingAsync(Refs As List(Of String))
        Await Task.Run(Sub() AttacheImportFileAfterSaving(Refs))
    End Sub

#End Region


#Region " =BO Commands "

    ''' <summary>
    ''' Sends the mail profile for a list of source objects. When the command needs user input, the
    ''' parameter dialog may replace the dictionary; a cancel ends the method after the dialog's
    ''' cancel alert. Any failure is logged and reported to the host.
    ''' </summary>
    Protected Sub GenerateMailForUISheet(info As velvatix.BO.CMDInfo, sources As List(Of Object), Optional params As Dictionary(Of String, String) = Nothing)
        Try
            '1.Provide parameters

            Dim dic As Dictionary(Of String, String) = params
            If info.NeedToAskUser Then
                ' UserProvidedParameters takes dic ByRef, so on OK the local dictionary becomes
                ' the dialog's dictionary while the caller's params reference is left unchanged.
                If Not UserProvidedParameters(info, dic) Then
                    Return
                End If
            End If

            '3.Run Info Mail section
            info.SendMail_List(dic, sources)

            SendMsg(velvatix.Helper.SatResourceProxy.ResStr("Ready"))

        Catch ex As Exception
            TextLogger.Log(ex)
            SendMsg(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Like GenerateMailForUISheet, but for a single data object and always starting from an empty
    ''' dictionary, so only dialog values reach the mail.
    ''' </summary>
    Protected Sub GenerateMailForUIGenPart(info As velvatix.BO.CMDInfo, data As Object)
        Try
            '1.Provide parameters
            Dim dic As New Dictionary(Of String, String)
            If info.NeedToAskUser Then
                If Not UserProvidedParameters(info, dic) Then
                    Return
                End If
            End If

            '3.Run Info Mail section
            info.SendMail(dic, data)

            SendMsg(velvatix.Helper.SatResourceProxy.ResStr("Complete running Mail profile"))

        Catch ex As Exception
            TextLogger.Log(ex)
            SendMsg(ex)
        End Try
    End Sub

    Private Sub GenerateMailJournal(Info As velvatix.BO.CMDInfo, _journal As BO.LA.J, _jline As BO.LA.JLine)


    End Sub
    Private Sub GenerateMailMovement(Info As velvatix.BO.CMDInfo, _m As velvatix.BO.PI.M, _mline As velvatix.BO.PI.MLine)

    End Sub
    ''' <summary>
    ''' Mail variant for a DataTable. LaunchOne uses it for "Mail" commands, with the given params
    ''' as the starting dictionary for the dialog.
    ''' </summary>
    Protected Sub GenerateMailDDB(Info As velvatix.BO.CMDInfo, params As Dictionary(Of String, String), data As DataTable, Optional nonDialog As Boolean = False)
        Try
            '1.Provide parameters
            Dim dic As Dictionary(Of String, String) = params
            If Info.NeedToAskUser Then
                If Not UserProvidedParameters(Info, dic) Then
                    Return
                End If
            End If

            '3.Run Info Mail section
            Info.SendMail_DataTable(dic, data)

            SendMsg(velvatix.Helper.SatResourceProxy.ResStr("Complete running Mail profile"))

        Catch ex As Exception
            TextLogger.Log(ex)
            SendMsg(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Fills defaults into the caller's dictionary: "type" from DefaultValue and "window" = "1". A
    ''' "refresh" value matching Y, 1 or True (ignoring case) forces a refresh even when
    ''' triggerRefresh is False. The "MSGO" command then goes to the host, with RefreshUICallBack
    ''' attached only when a refresh was requested.
    ''' </summary>
    Protected Overridable Sub LaunchMailComposer(dic As Dictionary(Of String, String), triggerRefresh As Boolean)

        If Not dic.ContainsKey("type") Then dic.Add("type", dic.DefaultValue)
        If Not dic.ContainsKey("window") Then dic.Add("window", "1")
        If dic.ContainsKey("refresh") AndAlso dic("refresh").MatchesRegExp("Y|1|True", True) Then triggerRefresh = True
        If triggerRefresh Then
            SendCmd(New velvatixCmdArgs With {._shortCut = "MSGO", ._RelatedData = dic}, AddressOf RefreshUICallBack)
        Else
            SendCmd(New velvatixCmdArgs With {._shortCut = "MSGO", ._RelatedData = dic}, Nothing)

        End If
    End Sub


#End Region

#Region " Popups as FloatPanel "
    ''' <summary>
    ''' Created on first use and reused for every popup of this part. WithEvents lets the Hidden and
    ''' Showing handlers below attach to it.
    ''' </summary>
    Private WithEvents _flyoutCenter As FlyoutPanel

    ''' <summary>
    ''' Popup variant that closes on an outside click; ShowDialog passes False instead.
    ''' CloseOnOuterClick is set only when the panel is first created, so the first call decides it
    ''' for later popups of the same part.
    ''' </summary>
    Protected Sub ShowPopUp(part As IPopupPart)
        If part Is Nothing Then Return
        OpenFlyoutCentered(part, True)
    End Sub
    Protected Sub ShowDialog(part As IPopupPart)
        If part Is Nothing Then Return
        OpenFlyoutCentered(part, False)
    End Sub

    ''' <summary>
    ''' The panel's Name, anchor, animation and owner are also set only once, from the first part
    ''' shown.
    ''' </summary>
    Private Sub OpenFlyoutCentered(part As IPopupPart, CloseOnOuterClick As Boolean)
        Me.Cursor = Cursors.WaitCursor
        If _flyoutCenter Is Nothing Then
            _flyoutCenter = New FlyoutPanel()
            _flyoutCenter.Name = part.Caption
            _flyoutCenter.Options.AnchorType = PopupToolWindowAnchor.Center
            _flyoutCenter.Options.AnimationType = PopupToolWindowAnimation.Slide
            _flyoutCenter.Options.CloseOnOuterClick = CloseOnOuterClick
            _flyoutCenter.OwnerControl = Me


        End If

        ' A part is inserted only into an empty panel, and the Hidden handler empties it. Each
        ' popup after a hide therefore shows the newly given part. The panel takes the full
        ' working-area width and the part's own height.
        If _flyoutCenter.Controls.Count = 0 Then
            Dim uc As Control = TryCast(part, Control)
            If uc IsNot Nothing Then
                _flyoutCenter.Controls.Add(uc)
                _flyoutCenter.Width = My.Computer.Screen.WorkingArea.Width
                _flyoutCenter.Height = uc.Height
                uc.Dock = DockStyle.Fill
            End If
        End If

        ' Focus goes to the panel first and then to the part's own focus target, so typing lands
        ' inside the popup.
        _flyoutCenter.ShowPopup()
        _flyoutCenter.Focus()
        part.SetFocus()

        Me.Cursor = Cursors.Arrow
    End Sub
    ''' <summary>
    ''' When the panel hides, the first hosted control's ReturnUrlCommand, if any, runs in this
    ''' part. The controls are then cleared so the next ShowPopUp can insert a new part.
    ''' </summary>
    Private Sub _flyoutCenter_Hidden(sender As Object, e As FlyoutPanelEventArgs) Handles _flyoutCenter.Hidden
        If _flyoutCenter.Controls.Count = 0 Then Return
        Dim part As IPopupPart = TryCast(_flyoutCenter.Controls(0), IPopupPart)
        If part IsNot Nothing Then
            If Not String.IsNullOrEmpty(part.ReturnUrlCommand) Then
                Me.RunURLCommand(velvatixCmdArgs.NewArgsFromURLLink(part.ReturnUrlCommand))
            End If
        End If
        _flyoutCenter.Controls.Clear()
    End Sub

    ''' <summary>
    ''' Makes the popup's tool form light and 90% opaque before it appears. Any error while styling
    ''' is swallowed so the popup still shows.
    ''' </summary>
    Private Sub _flyoutCenter_Showing(sender As Object, e As FlyoutPanelEventArgs) Handles _flyoutCenter.Showing
        Try
            Dim info As ToolFormObjectInfo = (TryCast(sender, FlyoutPanel)).GetCurrentObjectInfo()
            If info IsNot Nothing Then
                info.Form.BackColor = DXSystemColors.ControlLight
                info.Form.Opacity = 0.9
            End If
        Catch ex As Exception

        End Try

    End Sub


#End Region


#Region "Generic Import"

    ''' <summary>
    ''' Forwards the arguments to the host and attaches RefreshUICallBack only when TriggerRefresh
    ''' is set, so the part refreshes when the launched form closes.
    ''' </summary>
    Private Sub SendCommand(args As velvatixCmdArgs)
        If args.TriggerRefresh = True Then
            SendCmd(args, AddressOf RefreshUICallBack)
        Else
            SendCmd(args, Nothing)
        End If

    End Sub
    ''' <summary>
    ''' Dashboard parts refresh through RouteCommand("Refresh"), so their overridden routing runs.
    ''' Other parts call RefreshUCPart directly.
    ''' </summary>
    Protected Sub RefreshAfterRunCmd()
        If TypeOf Me Is Dashboard.DDBUC Then
            RouteCommand("Refresh")
        Else
            RefreshUCPart()
        End If
    End Sub

    ''' <summary>
    ''' Imports a DataTable by routing on dictionary keys. "ute" sends the table to a UTE dialog.
    ''' Otherwise, "show" = N or 0 imports at once, after an optional confirmation, and anything
    ''' else opens the import interface TIUC. A Nothing table only produces a message.
    ''' </summary>
    Protected Friend Sub RunTransferIn(dic As Dictionary(Of String, String), importData As DataTable, Optional info As velvatix.BO.CMDInfo = Nothing)
        If importData Is Nothing = False Then
            Dim triggerRefresh As Boolean = False

            ' An explicit "refresh" value wins. For example, refresh=1 refreshes even if
            ' info.RefreshAfterRunning is False; without the key, info decides, and with neither
            ' the part is not refreshed.
            If dic.ContainsKey("refresh") AndAlso dic("refresh").MatchesRegExp("Y|1|True", True) Then
                triggerRefresh = True
            ElseIf info IsNot Nothing Then
                triggerRefresh = info.RefreshAfterRunning
            End If


            If dic.ContainsKey("ute") Then
                SendCmd(New velvatixCmdArgs With {._shortCut = "UTE", ._ID = dic("ute"), ._bo = importData, ._window = "Dialog"}, Nothing)
            Else

                ' The import definition id is the dictionary's default value.
                Dim ifid As String = dic.DefaultValue
                ' When the command class is audited, the imported table is logged, through info as
                ' XML when info is given, otherwise through ALOG.
                If BO.PS.AuditList.Audit(GetType(BO.CMD).ToClassSchemaName()) Then
                    If info IsNot Nothing Then
                        info.Log(OBJ2XML.DoConvert(importData).ToString)
                    Else
                        ALOG.Log(importData, "TransferIn", String.Empty, Nothing)
                    End If
                End If

                '1. If require confirmation
                If dic.ContainsKey("show") AndAlso dic("show").MatchesRegExp("N|0", True) Then
                    Dim confirmtionText As String = String.Empty
                    If dic.ContainsKey("pfconfirmation") Then confirmtionText = dic("pfconfirmation")
                    If Not String.IsNullOrEmpty(confirmtionText) Then
                        ' Only OK imports. A cancel ends the branch with no import and no message.
                        If MsgBox.Confirm(confirmtionText) = Windows.Forms.DialogResult.OK Then
                            '3. Run transfer in and handle result
                            Dim nItems As Integer = RefDataImporter.Import(ifid, importData, dic)
                            ' Form flagging runs after a successful import and before the refresh,
                            ' so a refreshed view already shows the flag.
                            RunFormFlaggingAfterPosting(dic)
                            If triggerRefresh Then RefreshAfterRunCmd()
                            Dim txt As String = String.Format(SatResourceProxy.ResStr("{0} records of type {1} has been imported"), nItems, ifid)
                            DisplayImportResult(txt)
                        End If
                    Else
                        '3. Run transfer in and handle result
                        Dim nItems As Integer = RefDataImporter.Import(ifid, importData, dic)
                        RunFormFlaggingAfterPosting(dic)
                        If triggerRefresh Then RefreshAfterRunCmd()
                        Dim txt As String = String.Format(SatResourceProxy.ResStr("{0} records of type {1} has been imported"), nItems, ifid)
                        DisplayImportResult(txt)
                    End If
                Else
                    ' On the interface path, the callback depends only on the "refresh" key, not
                    ' on info.RefreshAfterRunning.
                    If dic.ContainsKey("refresh") AndAlso dic("refresh").MatchesRegExp("Y|1") Then
                        '4. Open importing interface
                        SendCmd(New velvatixCmdArgs With {._shortCut = "TIUC", ._ID = ifid, ._bo = importData, ._RelatedData = dic, .IsUCPart = True}, AddressOf RefreshUICallBack)
                    Else
                        '4. Open importing interface
                        SendCmd(New velvatixCmdArgs With {._shortCut = "TIUC", ._ID = ifid, ._bo = importData, ._RelatedData = dic, .IsUCPart = True}, Nothing)
                    End If
                End If
            End If
        Else
            SendMsg(SatResourceProxy.ResStr("Datatable is empty"))
        End If
    End Sub

    ''' <summary>
    ''' With ShowUI False, the table is imported into the list, its revisions are posted, the form
    ''' is flagged, the part optionally refreshed and a posting alert created. Errors inside the Try
    ''' go to an error box and the log, which is flushed. A Nothing source raises BusinessRuleStop
    ''' outside the Try, so it reaches the caller.
    ''' </summary>
    Protected Sub LaunchPayRollImport(velvatixArg As velvatixCmdArgs)
        Dim dic As Dictionary(Of String, String) = velvatixArg.GetDictionary
        Dim data As Object = velvatixArg.BO
        Dim triggerRefresh As Boolean = velvatixArg.TriggerRefresh
        If velvatixArg.ShowUI = False Then
            If data Is Nothing Then ExceptionThower.BusinessRuleStop("Source data table is empty")
            Try
                ' Implicit conversion from Object; a source that is not a DataTable throws here
                ' and ends in the Catch.
                Dim dt As DataTable = data

                Dim lst As BO.HR.EPRList
                lst = BO.HR.EPRList.Import(dt)
                Dim import_count As Integer = lst.Count()
                Dim posted_count As Integer = lst.PostRevision
                RunFormFlaggingAfterPosting(dic)
                If triggerRefresh Then RefreshAfterRunCmd()

                HR.EPIUC.CreatePostingAlert(Me, posted_count)
            Catch ex As Exception
                MsgBox.ShowError(ex)
                TextLogger.Log(ex)
                TextLogger.Flush()
            End Try
        Else  ' show UI
            SendCommand(velvatixArg)
        End If
    End Sub

    ''' <summary>
    ''' Silent journal import. The source table is imported, checked against the target ledger, then
    ''' posted, rough-posted or held according to the mode. Journals that fail validation are
    ''' reopened in the visible JIUC interface with the dictionary.
    ''' </summary>
    Protected Sub LaunchJImport(velvatixArg As velvatixCmdArgs)
        ' Marked before branching, so the same arguments also carry the flag when they are
        ' forwarded to the host.
        velvatixArg.IsUCPart = True
        Dim dic As Dictionary(Of String, String) = velvatixArg.GetDictionary
        Dim data As Object = velvatixArg.BO
        Dim triggerRefresh As Boolean = velvatixArg.TriggerRefresh

        If velvatixArg.ShowUI = False Then
            If data Is Nothing Then ExceptionThower.BusinessRuleStop("Source data table is empty")

            '0. Stage command settings
            Dim mode As String = "PostRough"
            ' The mode starts as PostRough and becomes Post when RoughMode is 0. The "post",
            ' "hold" and "rough" keys are then checked in that order, and the last one present
            ' wins. For example, post=1 with hold=1 gives Hold, and hold=1 with rough=1 gives
            ' PostRough.
            If ToInteger(BO.LA.LDInfo.GetLDInfo().RoughMode) = 0 Then mode = "Post"
            If dic.ContainsKey("post") AndAlso dic("post").MatchesRegExp("y|1") Then mode = "Post"
            If dic.ContainsKey("hold") AndAlso dic("hold").MatchesRegExp("y|1") Then mode = "Hold"
            If dic.ContainsKey("rough") AndAlso dic("rough").MatchesRegExp("y|1") Then mode = "PostRough"
            Dim shrinkAccount As Boolean
            ' "shrink" = y or 1 is passed to the import as shrinkAccount.
            If dic.ContainsKey("shrink") AndAlso dic("shrink").MatchesRegExp("y|1") Then shrinkAccount = True

            '1. Import Journals
            Dim _journals As BO.LA.JI = BO.LA.JI.Import(CType(data, DataTable), shrinkAccount)

            '2. Checking Ledger Code before posting
            If Not mode = "Hold" AndAlso dic.ContainsKey("ledger") AndAlso dic("ledger").Trim.Length > 0 AndAlso dic("ledger").Trim.ToUpper <> _journals.LDG Then
                ExceptionThower.BusinessRuleStop(SatResourceProxy.ResStr("Journal is targeted for Ledger {0}. You can not post it to current ledger {1}"), dic("ledger"), _journals.LDG)
            End If

            '3. Handle validation errors
            If _journals.IsValid AndAlso _journals.Count > 0 Then
                Dim confirmtionText As String = velvatixArg.GetConfirmationText()
                If Not String.IsNullOrEmpty(confirmtionText) Then
                    ' A cancelled confirmation returns without posting and without a message.
                    If MsgBox.Confirm(confirmtionText) <> Windows.Forms.DialogResult.OK Then Return
                End If
                Dim nItems As Integer, batch As Integer
                Select Case mode
                    Case "PostRough", "Post"

                        ' Post and PostRough share flagging, refresh and the posting alert, and
                        ' differ only in the posting call.
                        If mode = "Post" Then
                            nItems = _journals.Post(False, False)
                        Else
                            nItems = _journals.PostRough(False, False)
                        End If

                        RunFormFlaggingAfterPosting(dic)
                        If triggerRefresh Then RefreshAfterRunCmd()

                        LA.JIUC.CreatePostingAlert(Me, nItems)
                    Case "Hold"
                        '3. Hold
                        batch = _journals.Hold
                        RunFormFlaggingAfterPosting(dic)
                        If triggerRefresh Then RefreshAfterRunCmd()
                        LA.JIUC.CreateHoldAlert(Me, batch)
                End Select
            Else
                '4. If validation fail, switch to UI mode
                TextLogger.Log(SatResourceProxy.ResStr("Journal is not valid, run in visible mode"))
                ' The imported journals travel inside a wrapper marked with source 99, together
                ' with the original dictionary.
                SendCmd(New velvatixCmdArgs With {._shortCut = "JIUC", ._bo = New BO.LA.JIWrapper With {._JI = _journals, ._Source = 99}, ._RelatedData = dic, .IsUCPart = True}, Nothing)
            End If
        Else
            SendCommand(velvatixArg)
        End If
    End Sub

    ''' <summary>
    ''' Unlike the journal import, a Nothing source is rejected before ShowUI is checked, so it
    ''' fails even when the interface was requested.
    ''' </summary>
    Protected Sub LaunchMImport(velvatixArg As velvatixCmdArgs)
        velvatixArg.IsUCPart = True
        Dim dic As Dictionary(Of String, String) = velvatixArg.GetDictionary
        Dim data As Object = velvatixArg.BO
        Dim triggerRefresh As Boolean = velvatixArg.TriggerRefresh

        If data Is Nothing Then ExceptionThower.BusinessRuleStop("Source data table is empty")
        If velvatixArg.ShowUI = False Then
            Dim mode As String = "Post"
            ' "hold" = y or 1, ignoring case, holds the movements; any other value posts them.
            If dic.GetValueByKey("hold", String.Empty).MatchesRegExp("y|1", True) Then mode = "Hold"
            Dim movements As BO.PI.MI = BO.PI.MI.Import(data)
            If movements.IsValid AndAlso movements.Count > 0 Then
                Dim confirmtionText As String = velvatixArg.GetConfirmationText()
                If Not String.IsNullOrEmpty(confirmtionText) Then
                    If MsgBox.Confirm(confirmtionText) <> Windows.Forms.DialogResult.OK Then Return
                End If
                Dim confirmationText As String = String.Empty
                Select Case mode
                    Case "Post"
                        ' The posted batch number is taken from the Post result and passed to the
                        ' posting alert.
                        Dim postedBatch As Object = movements.Post(False).BatchNo
                        RunFormFlaggingAfterPosting(dic)
                        PI.MIUC.CreatePostingAlert(Me, postedBatch)
                    Case "Hold"
                        Dim heldBatch As String = movements.Hold.BatchNo
                        RunFormFlaggingAfterPosting(dic)
                        PI.MIUC.CreateHoldAlert(Me, heldBatch)
                End Select
                ' The refresh comes after either branch's alert.
                If triggerRefresh Then RefreshAfterRunCmd()
                DisplayImportResult(confirmationText)
            Else
                TextLogger.Log(SatResourceProxy.ResStr("Movement is not valid, run in visible mode"))
                'On a visible form sohuld not pass bo
                SendCmd(New velvatixCmdArgs With {._shortCut = "MIUC", ._bo = New BO.PI.MIWrapper With {._MI = movements, ._Source = 1}, ._RelatedData = dic, .IsUCPart = True}, Nothing)
            End If
        Else
            SendCommand(velvatixArg)
        End If
    End Sub

    ''' <summary>
    ''' Silent work order import. A plain DataTable is wrapped as a master-only set. Validation
    ''' decides between posting and sending the original arguments to the host for the visible form.
    ''' </summary>
    Protected Sub LaunchWOImport(velvatixArg As velvatixCmdArgs)

        Dim dic As Dictionary(Of String, String) = velvatixArg.GetDictionary
        Dim data As Object = velvatixArg.BO
        Dim triggerRefresh As Boolean = velvatixArg.TriggerRefresh
        If data Is Nothing Then ExceptionThower.BusinessRuleStop("Source data table is empty")
        If velvatixArg.ShowUI = False Then
            ' a gadget's range comes as one table: the orders without lines
            Dim src As BO.MasterDetailSet = If(TypeOf data Is DataTable, New BO.MasterDetailSet With {._master = data}, DirectCast(data, BO.MasterDetailSet))
            ' The mode comes from the "mode" key, then from the part's own arguments, then "I".
            ' For example, with no key and no part arguments the mode is "I".
            Dim ImportMode As String = dic.GetValueByKey("mode", MyVariableByName("mode", "I"))
            Dim woList As BO.EAM.WOList = BO.EAM.WO.ImportFromDataTable(src, ImportMode)
            Dim HasInvalidWO As Boolean
            ' The scan stops at the first invalid work order; one invalid order sends the whole
            ' batch to the visible form.
            For Each wo As BO.EAM.WO In woList
                If Not wo.IsValid Then
                    HasInvalidWO = True
                    Exit For
                End If
            Next
            If HasInvalidWO = True Then
                TextLogger.Log(SatResourceProxy.ResStr("WO is not valid, run in visible mode"))
                SendCmd(velvatixArg, Nothing)
            Else
                Dim confirmtionText As String = velvatixArg.GetConfirmationText()
                If Not String.IsNullOrEmpty(confirmtionText) Then
                    If MsgBox.Confirm(confirmtionText) <> Windows.Forms.DialogResult.OK Then
                        Return
                    End If
                End If
                ' Posting returns the numbers of the posted orders, which the alert lists.
                Dim nos As List(Of String) = woList.PostRevision(False)

                RunFormFlaggingAfterPosting(dic)
                If triggerRefresh Then RefreshAfterRunCmd()

                EAM.WOIUC.CreatePostingAlert(Me, nos)
            End If
        Else
            SendCommand(velvatixArg)
        End If

    End Sub
    ''' <summary>
    ''' Silent purchase order import. The source must already be a MasterDetailSet, so a plain
    ''' DataTable fails the DirectCast. Invalid headers open a new "POI" command carrying the same
    ''' data and dictionary.
    ''' </summary>
    Protected Sub LaunchPOImport(velvatixArg As velvatixCmdArgs)
        Dim dic As Dictionary(Of String, String) = velvatixArg.GetDictionary
        Dim data As Object = velvatixArg.BO
        Dim triggerRefresh As Boolean = velvatixArg.TriggerRefresh

        If data Is Nothing Then ExceptionThower.BusinessRuleStop("Source data table is empty")
        If velvatixArg.ShowUI = False Then
            Dim src As BO.MasterDetailSet = DirectCast(data, BO.MasterDetailSet)
            Dim POList As BO.PO.POHList = BO.PO.POH.ImportFromDataTable(src._master, src._detail)
            Dim HasInvalidPO As Boolean
            For Each header As BO.PO.POH In POList
                If Not header.IsValid Then
                    HasInvalidPO = True
                    Exit For
                End If
            Next
            If HasInvalidPO = True Then
                TextLogger.Log(SatResourceProxy.ResStr("PO is not valid, run in visible mode"))
                SendCmd(New velvatixCmdArgs("POI", String.Empty) With {._bo = data, ._RelatedData = dic}, Nothing)
            Else
                Dim confirmtionText As String = velvatixArg.GetConfirmationText()
                If Not String.IsNullOrEmpty(confirmtionText) Then
                    If MsgBox.Confirm(confirmtionText) <> Windows.Forms.DialogResult.OK Then
                        Return
                    End If
                End If
                Dim nos As List(Of String) = POList.PostRevision(False)

                RunFormFlaggingAfterPosting(dic)
                If triggerRefresh Then RefreshAfterRunCmd()

                PO.POIUC.CreatePostingAlert(Me, nos)
            End If
        Else
            SendCommand(velvatixArg)
        End If

    End Sub
    ''' <summary>
    ''' Same flow as the purchase order import for sales orders. When any header is invalid, the
    ''' original arguments are sent to the host unchanged.
    ''' </summary>
    Protected Sub LaunchSOImport(velvatixArg As velvatixCmdArgs)
        Dim dic As Dictionary(Of String, String) = velvatixArg.GetDictionary
        Dim data As Object = velvatixArg.BO
        Dim triggerRefresh As Boolean = velvatixArg.TriggerRefresh
        If data Is Nothing Then ExceptionThower.BusinessRuleStop("Source data table is empty")
        If velvatixArg.ShowUI = False Then
            Dim src As BO.MasterDetailSet = DirectCast(data, BO.MasterDetailSet)
            Dim SOList As BO.SO.SOHList = BO.SO.SOH.ImportFromDataTable(src._master, src._detail)
            Dim HasInvalidSO As Boolean
            For Each header As BO.SO.SOH In SOList
                If Not header.IsValid Then
                    HasInvalidSO = True
                    Exit For
                End If
            Next
            If HasInvalidSO = True Then
                TextLogger.Log(SatResourceProxy.ResStr("SO is not valid, run in visible mode"))
                SendCmd(velvatixArg, Nothing)
            Else
                Dim confirmtionText As String = velvatixArg.GetConfirmationText()
                If Not String.IsNullOrEmpty(confirmtionText) Then
                    If MsgBox.Confirm(confirmtionText) <> Windows.Forms.DialogResult.OK Then
                        Return
                    End If
                End If
                Dim nos As List(Of String) = SOList.PostRevision(False)

                RunFormFlaggingAfterPosting(dic)
                If triggerRefresh Then RefreshAfterRunCmd()

                SO.SOIUC.CreatePostingAlert(Me, nos)
            End If
        Else
            SendCommand(velvatixArg)
        End If
    End Sub

    ''' <summary>
    ''' Same flow for PRH headers and lines; the source must be a MasterDetailSet.
    ''' </summary>
    Protected Sub LaunchPRHImport(velvatixArg As velvatixCmdArgs)
        Dim dic As Dictionary(Of String, String) = velvatixArg.GetDictionary
        Dim data As Object = velvatixArg.BO
        Dim triggerRefresh As Boolean = velvatixArg.TriggerRefresh
        If data Is Nothing Then ExceptionThower.BusinessRuleStop("Source data table is empty")
        If velvatixArg.ShowUI = False Then
            Dim src As BO.MasterDetailSet = DirectCast(data, BO.MasterDetailSet)
            Dim PRHList As BO.PO.PRHList = BO.PO.PRH.ImportFromDataTable(src._master, src._detail)
            Dim HasInvalid As Boolean
            For Each header As BO.PO.PRH In PRHList
                If Not header.IsValid Then
                    HasInvalid = True
                    Exit For
                End If
            Next
            If HasInvalid = True Then
                TextLogger.Log(SatResourceProxy.ResStr("PR is not valid, run in visible mode"))
                SendCmd(velvatixArg, Nothing)
            Else
                Dim confirmtionText As String = velvatixArg.GetConfirmationText()
                If Not String.IsNullOrEmpty(confirmtionText) Then
                    If MsgBox.Confirm(confirmtionText) <> Windows.Forms.DialogResult.OK Then
                        Return
                    End If
                End If
                Dim nos As List(Of String) = PRHList.PostRevision(False)

                RunFormFlaggingAfterPosting(dic)
                If triggerRefresh Then RefreshAfterRunCmd()

                PO.PRHIUC.CreatePostingAlert(Me, nos)
            End If
        Else
            SendCommand(velvatixArg)
        End If
    End Sub
    ''' <summary>
    ''' Same flow for RQH. Here the Nothing check is inside the silent branch, so a visible request
    ''' with no data is still forwarded.
    ''' </summary>
    Protected Sub LaunchRQHImport(velvatixArg As velvatixCmdArgs)
        Dim dic As Dictionary(Of String, String) = velvatixArg.GetDictionary
        Dim data As Object = velvatixArg.BO
        Dim triggerRefresh As Boolean = velvatixArg.TriggerRefresh
        If velvatixArg.ShowUI = False Then
            If data Is Nothing Then ExceptionThower.BusinessRuleStop("Source data table is empty")
            Dim src As BO.MasterDetailSet = DirectCast(data, BO.MasterDetailSet)
            Dim RQHList As BO.PO.RQHList = BO.PO.RQH.ImportFromDataTable(src._master, src._detail)
            Dim HasInvalid As Boolean
            For Each header As BO.PO.RQH In RQHList
                If Not header.IsValid Then
                    HasInvalid = True
                    Exit For
                End If
            Next
            If HasInvalid = True Then
                TextLogger.Log(SatResourceProxy.ResStr("Quotation is not valid, run in visible mode"))
                SendCmd(velvatixArg, Nothing)
            Else
                Dim confirmtionText As String = velvatixArg.GetConfirmationText()
                If Not String.IsNullOrEmpty(confirmtionText) Then
                    If MsgBox.Confirm(confirmtionText) <> Windows.Forms.DialogResult.OK Then
                        Return
                    End If
                End If
                Dim nos As List(Of String) = RQHList.PostRevision(False)

                RunFormFlaggingAfterPosting(dic)
                If triggerRefresh Then RefreshAfterRunCmd()

                PO.RQHIUC.CreatePostingAlert(Me, nos)
            End If
        Else
            SendCommand(velvatixArg)
        End If
    End Sub
    ''' <summary>
    ''' Same flow for ADH. Like the work order import, a plain DataTable is accepted and wrapped as
    ''' a master-only set.
    ''' </summary>
    Protected Sub LaunchADHImport(velvatixArg As velvatixCmdArgs)
        Dim dic As Dictionary(Of String, String) = velvatixArg.GetDictionary
        Dim data As Object = velvatixArg.BO
        Dim triggerRefresh As Boolean = velvatixArg.TriggerRefresh
        If data Is Nothing Then ExceptionThower.BusinessRuleStop("Source data table is empty")
        If velvatixArg.ShowUI = False Then
            Dim src As BO.MasterDetailSet = If(TypeOf data Is DataTable, New BO.MasterDetailSet With {._master = data}, DirectCast(data, BO.MasterDetailSet))
            Dim ADHList As BO.HR.ADHList = BO.HR.ADH.ImportFromDataTable(src._master, src._detail)
            Dim HasInvalid As Boolean
            For Each header As BO.HR.ADH In ADHList
                If Not header.IsValid Then
                    HasInvalid = True
                    Exit For
                End If
            Next
            If HasInvalid = True Then
                TextLogger.Log(SatResourceProxy.ResStr("Advance is not valid, run in visible mode"))
                SendCmd(velvatixArg, Nothing)
            Else
                Dim confirmtionText As String = velvatixArg.GetConfirmationText()
                If Not String.IsNullOrEmpty(confirmtionText) Then
                    If MsgBox.Confirm(confirmtionText) <> Windows.Forms.DialogResult.OK Then
                        Return
                    End If
                End If
                Dim nos As List(Of String) = ADHList.PostRevision(False)

                RunFormFlaggingAfterPosting(dic)
                If triggerRefresh Then RefreshAfterRunCmd()

                HR.ADHIUC.CreatePostingAlert(Me, nos)
            End If
        Else
            SendCommand(velvatixArg)
        End If
    End Sub
    ''' <summary>
    ''' A part hosted in UCBaseHostingForm shows the result in a message box. Elsewhere it becomes a
    ''' host alert, which is dropped without a host.
    ''' </summary>
    Private Sub DisplayImportResult(msg As String)
        If TypeOf _host Is UCBaseHostingForm Then
            MsgBox.Confirm(msg)
        Else
            SendMsg(msg)
        End If
    End Sub
#End Region


#Region "Upload Docs"
    ''' <summary>
    ''' The reference comes from the "reference" key, otherwise from the default parameter, and
    ''' "transtype" is optional. Without a reference no file dialog opens, only a message.
    ''' </summary>
    Private Sub DocUpload(Arg As Helper.velvatixCmdArgs)
        '1. Check for documents reference
        Dim dic As Dictionary(Of String, String)
        Dim dolRef As String = String.Empty
        Dim dolType As String = String.Empty
        dic = Arg.GetNonEmptyDictionary
        If dic.ContainsKey("reference") Then
            dolRef = dic("reference")
        Else
            dolRef = Arg.GetDefaultParameter()
        End If
        If dic.ContainsKey("transtype") Then dolType = dic("transtype")

        If Not String.IsNullOrEmpty(dolRef) Then
            '2. Get filename(s)
            Using ofd As New Windows.Forms.OpenFileDialog
                ofd.Multiselect = True
                ' Several files may be chosen. The whole dictionary and the chosen names go to
                ' SubmitFile, which returns one line per uploaded file.
                If ofd.ShowDialog = Windows.Forms.DialogResult.OK Then

                    '3. Upload files
                    Dim lst As List(Of String) = BO.DM.DOC.SubmitFile(dic, ofd.FileNames)
                    If lst.Count > 0 Then
                        ' The count is taken before the header is inserted, so it counts files
                        ' only. For example, two files give "Uploaded 2 files:" followed by the
                        ' two lines.
                        lst.Insert(0, String.Format(SatResourceProxy.ResStr("Uploaded {0} files:"), lst.Count))
                        ' The refresh runs before the alert is raised.
                        If Arg.TriggerRefresh Then RefreshAfterRunCmd()
                        CreateDocUploadAlert(Me, String.Join(Environment.NewLine, lst.ToArray), dolRef, dolType)
                    Else
                        SendMsg(SatResourceProxy.ResStr("No file uploaded"))
                    End If
                End If
            End Using
        Else
            SendMsg(SatResourceProxy.ResStr("Please provide Document Reference for uploading documents"))
        End If
    End Sub
    ''' <summary>
    ''' The alert links to the DQUI view filtered by the given reference and transaction type, with
    ''' the localized caption "Documents uploaded" and the file list as its text.
    ''' </summary>
    Public Shared Sub CreateDocUploadAlert(part As UCBase, msg As String, dol_ref As String, dol_Type As String)
        Dim url As String = String.Format("lanletec://DQUI?REFERENCE={0}&TRANS_TYPE={1}", dol_ref, dol_Type)
        Dim velvatixArg As velvatixCmdArgs = velvatixCmdArgs.LinkToData(url, SatResourceProxy.ResStr("Documents uploaded"), msg)
        part.Alert(velvatixArg)
    End Sub
#End Region

#Region "Upload image"
    Private Sub ImgUpload(Arg As Helper.velvatixCmdArgs)
        ' The default parameter is the resource entry key; a blank key does nothing.
        Dim dEntryString As String = Arg.GetDefaultParameter
        If Not String.IsNullOrWhiteSpace(dEntryString) Then
            Dim fns() As String = FileName.AskUploadFileNames("Select file name(s) for uploading")
            If fns IsNot Nothing AndAlso fns.Count > 0 Then
                ' Only the first chosen file is loaded and uploaded.
                Dim fn As String = fns(0)
                Dim im As Image = Image.FromFile(fn)
                If im IsNot Nothing Then
                    velvatix.BO.Apps.ResourceRepository.UploadImage(dEntryString, im)
                End If
            End If
        End If
    End Sub
#End Region


#Region " Form Flagging "
    ''' <summary>
    ''' Merges the part's own non-empty arguments with the given dictionary. Nothing happens unless
    ''' all three keys "pfaction", "pbformcode" and "pfdataid" are present. For example,
    ''' pfaction=Approve, pbformcode=F01 and pfdataid=42 mark data id 42 on the matching form
    ''' action, when PFAInfoList holds that code.
    ''' </summary>
    Protected Sub RunFormFlaggingAfterPosting(Optional dic As Dictionary(Of String, String) = Nothing)
        Dim pfa_dic As Dictionary(Of String, String) = If(_args Is Nothing, Nothing, _args.GetNonEmptyDictionary())
        ' Without part arguments the caller's dictionary is used alone; with neither, the method
        ' returns.
        If pfa_dic Is Nothing Then
            pfa_dic = dic
        Else
            pfa_dic.Merge(dic)
        End If

        If pfa_dic Is Nothing Then Return

        Dim PFAName, PbFormCode As String, PFDataId As String
        PFAName = Nothing : PbFormCode = Nothing : PFDataId = Nothing
        If pfa_dic.ContainsKey("pfaction") Then
            PFAName = pfa_dic("pfaction")
        Else
            Return
        End If
        If pfa_dic.ContainsKey("pbformcode") Then
            PbFormCode = pfa_dic("pbformcode")
        Else
            Return
        End If
        If pfa_dic.ContainsKey("pfdataid") Then
            PFDataId = pfa_dic("pfdataid")
        Else
            Return
        End If
        Dim info As PFAInfo = Nothing
        If BO.PFAInfoList.ContainsCode(PbFormCode, PFAName, info) Then info.MarkingPFD(PFDataId.ToInteger)
    End Sub
#End Region


#Region " BasicCommand "

    ''' <summary>
    ''' Validates a journal, movement or amended object through a FlexCel template. The template is
    ''' rendered with the source data and the results are read back into a table. Rows with errors
    ''' stop the update, one value per result column is written into the target's properties, and
    ''' warnings are shown. Other target types outside the Amend stage pass through untouched.
    ''' </summary>
    Protected Sub Validate_UpdateBO(info As velvatix.BO.CMDInfo, SourceData As List(Of DataTable), TargetObject As Object)
        If TargetObject Is Nothing Then Return

        If TypeOf TargetObject Is velvatix.BO.LA.J OrElse TypeOf TargetObject Is velvatix.BO.LA.JI OrElse TypeOf TargetObject Is velvatix.BO.PI.M OrElse TypeOf TargetObject Is velvatix.BO.PI.MI OrElse _uiStage = PartStages.Amend Then
            ' Such a command needs a template because the template does the validation; without
            ' one it only sends a message.
            If String.IsNullOrEmpty(info.Template) Then
                SendMsg("Template is required for command {0} because it's used for validation", info.Descriptn)
                Return
            End If
            Dim TemplateName As String = info.GetTemplateName
            Dim params As Dictionary(Of String, String) = Nothing
            If info.NeedToAskUser = True Then
                If Not UserProvidedParameters(info, params) Then Return
            End If
            Dim xls As FlexCel.XlsAdapter.XlsFile = Nothing
            FlexelReporter.CreateReportInMemory(xls, SourceData, TemplateName, params)
            ' With SaveReport the rendered workbook is saved and opened for the user, and nothing
            ' is written back to the target.
            If info.SaveReport Then

                xls.AllowOverwritingFiles = True
                Dim OutputFileName As String = FlexcelRepository.GetReportFileName(TemplateName, False)
                xls.Save(OutputFileName)
                Process_Launcher.Process_Start(OutputFileName)

            Else
                Dim dt As DataTable = Nothing
                Dim rda As New ExcelReader(xls)
                ' Map fields defined in the workbook take precedence over the command's named
                ' range. Without either there is no way to read results, so the method reports
                ' that and returns.
                If rda.GetMapFields("").Count > 0 Then
                    dt = rda.ReadMappingRanges("")
                ElseIf Not String.IsNullOrEmpty(info.NameRange) Then
                    Try
                        dt = rda.ReadExcelRange(info.NameRange)
                    Catch ex As Exception
                        SendMsg(SatResourceProxy.ResStr("Name Range '{0}' does not exists in the report template {1}"), info.NameRange, TemplateName)
                        TextLogger.Log(ex)
                        Return
                    End Try

                Else
                    SendMsg(SatResourceProxy.ResStr("Lanletec Command have no information how to get the data back after verification.{0}Set the name range or map ranges on the template file"), Environment.NewLine)
                    Return
                End If

                'Run error
                Dim dtColumns As Dictionary(Of String, Integer) = dt.MyColumns()

                ' An "Error" column collects every non-empty error cell. Any error is shown,
                ' logged and raised as a business rule exception before any property is set.
                If dtColumns.ContainsKey("Error") Then
                    Dim errors As New List(Of String)
                    For Each row As DataRow In dt.Rows
                        Dim err As String = DNz(row(dtColumns("Error")), String.Empty)
                        If Not String.IsNullOrEmpty(err) Then errors.Add(err)
                    Next
                    If errors.Count > 0 Then
                        Dim txt As String = String.Join(Environment.NewLine, errors.ToArray)
                        MsgBox.ShowError(txt)
                        TextLogger.Log("Command {1}({0}) triggered", info.CmdId, info.Descriptn)
                        ExceptionThower.BusinessRuleStop(txt)
                    End If
                End If
                Dim AffectedFields As New List(Of String)

                'Group values for each edit column
                For Each pair As KeyValuePair(Of String, Integer) In dtColumns
                    ' Every column other than Error and Warning names a property of the target.
                    ' For example, a column "Status" whose first row holds "Checked" sets Status
                    ' to "Checked". A property that fails to set is recorded as a failure instead
                    ' of stopping the loop.
                    If Not pair.Key.MatchesRegExp("^Error$|^Warning$") Then
                        For Each rw As DataRow In dt.Rows
                            '5. updatebo it does have a backup procedure
                            Dim Value As String = DNz(rw(pair.Value), String.Empty)
                            Try
                                UpdateCmd.UpdateObj(TargetObject, pair.Key, Value)
                                AffectedFields.Add(String.Format(SatResourceProxy.ResStr("Property '{0}' has been set to '{1}' by command {2}"), pair.Key, Value, info.Descriptn))
                            Catch ex As Exception
                                AffectedFields.Add(String.Format(SatResourceProxy.ResStr("Failed to set property '{0}' to '{1}'. {2}"), pair.Key, Value, ex.Message))
                            End Try
                            ' Leaves the row loop after the first row, so only the first row's
                            ' value is applied for each column.
                            Exit For
                        Next
                    End If

                Next

                If AffectedFields.Count > 0 Then
                    ' A "ShowStatus" column makes the property summary visible in a message box
                    ' headed by the command id and description; otherwise the summary goes only to
                    ' the log.
                    If dtColumns.ContainsKey("ShowStatus") Then
                        AffectedFields.Insert(0, String.Format(SatResourceProxy.ResStr("Running Lanletec command: {0}-{1}"), info.CmdId, info.Descriptn))
                        MsgBox.Confirm(String.Join(Environment.NewLine, AffectedFields.ToArray))
                    Else
                        TextLogger.Log(String.Join(Environment.NewLine, AffectedFields.ToArray))
                    End If
                End If

                ' Warnings are shown after the properties were set and do not stop anything.
                If dtColumns.ContainsKey("Warning") Then
                    Dim warnings As New List(Of String)
                    For Each row As DataRow In dt.Rows
                        Dim warning As String = DNz(row(dtColumns("Warning")), String.Empty)
                        If Not String.IsNullOrEmpty(warning) Then warnings.Add(warning)
                    Next
                    If warnings.Count > 0 Then MsgBox.Confirm(String.Join(Environment.NewLine, warnings.ToArray))

                End If

            End If


        End If

    End Sub


#End Region

#Region " Run URLCommand "

    ''' <summary>
    ''' Convenience overload that builds the arguments from parts and dispatches them like a parsed
    ''' link.
    ''' </summary>
    Public Overridable Sub RunURLCommand(cmd As String, arg As String, Optional pWindow As String = "", Optional obj As Object = Nothing)
        Dim Args As New velvatixCmdArgs(cmd, arg, pWindow, obj)
        RunURLCommand(Args)
    End Sub
    ''' <summary>
    ''' Builds arguments from the command's own link, merges the given params into the command's
    ''' parameters, and attaches the data table and the command info. The result is dispatched
    ''' through RunURLCommand, so user-defined commands reach the same shortcut routing as links.
    ''' </summary>
    Private Sub LaunchLanletecCommand(info As velvatix.BO.CMDInfo, obj As DataTable, Optional params As Dictionary(Of String, String) = Nothing)

        'Decorate and running actual command
        Dim link As String = info.MyCommand()
        Dim dic As Dictionary(Of String, String) = info.ParseAndMergeParams(params)

        Dim launchArg As New velvatixCmdArgs(link)
        launchArg._RelatedData = dic
        launchArg._bo = obj
        launchArg._cmdInfo = info
        RunURLCommand(launchArg)

    End Sub
    ''' <summary>
    ''' Run command for both cmd panel and workareas
    ''' </summary>
    ''' <param name="velvatixArgs"></param>
    ''' <remarks></remarks>
    Public Overridable Sub RunURLCommand(velvatixArgs As velvatixCmdArgs)
        ' Shortcuts are tested in the order of the Case lines and the first match wins. Most
        ' patterns are anchored and ignore case, but "^setting" matches any shortcut that starts
        ' with setting, and "RunCmd" matches any shortcut that contains it. Unmatched shortcuts go
        ' to the host, with a refresh callback when TriggerRefresh is set.
        Me.Cursor = Cursors.WaitCursor
        TextLogger.Log("{1} - Run URL command {0}", velvatixArgs.UrlCommand(), Me.GetType.ToString)
        Dim shortCut As String = velvatixArgs.ShortCut
        Select Case True
            Case shortCut.MatchesRegExp("^run$", True)
                ' "run" starts an external program built from the non-empty parameters.
                RunExternalApplication(velvatixArgs.GetNonEmptyDictionary)


#Region "UI Commands"
            Case shortCut.MatchesRegExp("^setting", True)
                velvatix.BO.Apps.Setting.SaveSetting(velvatixArgs)

            Case shortCut.MatchesRegExp("^docupload$", True)
                DocUpload(velvatixArgs)

            Case shortCut.MatchesRegExp("^imgupload$", True)
                ImgUpload(velvatixArgs)

            Case shortCut.MatchesRegExp("^mail$", True)
                ' With ShowUI the mail profile named by the default parameter runs directly on the
                ' attached table and its result is alerted. Otherwise the mail composer is opened.
                If velvatixArgs.ShowUI Then
                    'In Dashboard it should be mail or MSGO command
                    Dim mailCmdId As String = velvatixArgs.GetDefaultParameter()

                    Dim mInfo As BO.Mail.MCDInfo = BO.Mail.MCDInfoList.GetMCDInfo(mailCmdId)
                    Dim dt As DataTable = velvatixArgs.BO
                    Dim results As String = mInfo.Run(velvatixArgs.GetNonEmptyDictionary, dt)
                    Alert(velvatixCmdArgs.NewTextAlert("SendMailResult: {0}", results))
                Else
                    LaunchMailComposer(velvatixArgs.GetNonEmptyDictionary, velvatixArgs.TriggerRefresh)
                End If
#End Region

            Case shortCut.MatchesRegExp("^sms$", True)
                ' The SMS profile named by the default parameter runs on the attached table, and
                ' its result text becomes an alert.
                Dim smsCmdId As String = velvatixArgs.GetDefaultParameter()

                Dim smInfo As BO.SMS.SMDInfo = BO.SMS.SMDInfoList.GetSMDInfo(smsCmdId)
                Dim sdt As DataTable = velvatixArgs.BO
                Dim results As String = smInfo.Run(velvatixArgs.GetNonEmptyDictionary, sdt)
                Alert(velvatixCmdArgs.NewTextAlert("Send SMS Result: {0}", results))

            Case shortCut.MatchesRegExp("^drill$", True)
                ' "drill" opens the analyser on a stored query, and "report" renders or shows a
                ' query or template.
                RunDrillDown(velvatixArgs.GetNonEmptyDictionary)
            Case shortCut.MatchesRegExp("^report$", True)
                RunReport(velvatixArgs.GetNonEmptyDictionary, velvatixArgs.BO)
            Case shortCut.MatchesRegExp("^EPI$", True)
                LaunchPayRollImport(velvatixArgs)
            Case shortCut.MatchesRegExp("^arji$", True)
                ' "arji" is not handled locally; it goes straight to the host, refreshing on close
                ' when requested.
                SendCommand(velvatixArgs)
            Case shortCut.MatchesRegExp("^ji$", True)
                LaunchJImport(velvatixArgs)
            Case shortCut.MatchesRegExp("^prhj$", True)
                ' The default parameter is the hold number, converted to an integer.
                Dim holdNo As Integer = velvatixArgs.GetDefaultParameter().ToInteger()
                Launch_Post_Rough_A_Held_Journal(holdNo, velvatixArgs.TriggerRefresh)
            Case shortCut.MatchesRegExp("^phj$", True)
                Dim holdNo As Integer = velvatixArgs.GetDefaultParameter().ToInteger()
                Launch_Post_A_Held_Journal(holdNo, velvatixArgs.TriggerRefresh)
            Case shortCut.MatchesRegExp("^poi$", True)
                LaunchPOImport(velvatixArgs)
            Case shortCut.MatchesRegExp("^woi$", True)
                LaunchWOImport(velvatixArgs)
            Case shortCut.MatchesRegExp("^soi$", True)
                LaunchSOImport(velvatixArgs)
            Case shortCut.MatchesRegExp("^PRHI$", True)
                LaunchPRHImport(velvatixArgs)
            Case shortCut.MatchesRegExp("^RQHI$", True)
                LaunchRQHImport(velvatixArgs)
            Case shortCut.MatchesRegExp("^ADHI$", True)
                LaunchADHImport(velvatixArgs)
            Case shortCut.MatchesRegExp("^mi$", True)
                LaunchMImport(velvatixArgs)
            Case shortCut.MatchesRegExp("^import$|^transferin$", True)
                'TransferIN
                If TypeOf (velvatixArgs.BO) Is DataTable Then
                    RunTransferIn(velvatixArgs.GetNonEmptyDictionary, velvatixArgs.BO, velvatix.BO.CMDInfo.GetDashboardCMDInfo(Me.GetIdValue().ToString, velvatixArgs.ToUrlCommandString(False)))
                Else
                    Alert(velvatixCmdArgs.NewTextAlert("Datatable is empty"))
                End If


            Case shortCut.MatchesRegExp("^delete$", True)

                ' An optional confirmation text guards the delete, and a cancel returns at once.
                Dim confirmationText As String = velvatixArgs.GetConfirmationText()
                If Not String.IsNullOrEmpty(confirmationText) Then
                    If MsgBox.Confirm(confirmationText) <> Windows.Forms.DialogResult.OK Then
                        Return
                    End If
                End If
                velvatix.BO.DeleteCmd.Delete(velvatixArgs)

                ' After deleting, the part refreshes if asked and shows the acknowledgement
                ' message when one is defined.
                If velvatixArgs.TriggerRefresh Then RefreshAfterRunCmd()
                Dim msg As String = velvatixArgs.GetAcknowledmentMsg()
                If Not String.IsNullOrEmpty(msg) Then SendMsg(msg)

            Case shortCut.MatchesRegExp("^insertupdate$", True)
                ' When InsertUpdate returns False, its output variable, read as a string, is shown
                ' as the message.
                If Not velvatix.BO.UpdateCmd.InsertUpdate(velvatixArgs) Then SendMsg(velvatixArgs.GetOutputVariable(Of String)())
            Case shortCut.MatchesRegExp("^SQL$", True)
                ' The script rows come from the attached table and the connection comes from the
                ' SQL command info built from the shortcut.
                RunSqlScript(CMDInfo.GetSQLCMDInfo(shortCut), velvatixArgs.BO)
                If velvatixArgs.TriggerRefresh Then
                    RefreshAfterRunCmd()
                End If
            Case shortCut.MatchesRegExp("RunCmd", True)
                Dim cmdId As String = velvatixArgs.GetDefaultParameter
                Dim sourceData As DataTable = velvatixArgs.BO
                Dim commandInfo As velvatix.BO.CMDInfo = Nothing
                ' An unknown command id does nothing. Status 1 reports the command as closed and 2
                ' as suspended; any other status runs it with the non-empty parameters and the
                ' attached table.
                If velvatix.BO.CMDInfoList.ContainsCode(cmdId, commandInfo) Then
                    If commandInfo.Status = 1 Then
                        Alert(velvatixCmdArgs.NewTextAlert("Selected Command is closed"))
                    ElseIf commandInfo.Status = 2 Then
                        Alert(velvatixCmdArgs.NewTextAlert("Selected command is suspended"))
                    Else
                        RunUserDefinedCommand(commandInfo, velvatixArgs.GetNonEmptyDictionary, sourceData)
                        ' The command's own RefreshAfterRunning flag decides the refresh here, not
                        ' TriggerRefresh.
                        If commandInfo.RefreshAfterRunning Then RefreshUCPart()
                    End If
                End If
            Case Else
                If velvatixArgs.TriggerRefresh Then
                    SendCmd(velvatixArgs, AddressOf RefreshUICallBack)
                Else
                    SendCmd(velvatixArgs, Nothing)
                End If
        End Select
        Me.Cursor = Cursors.Arrow
    End Sub

    ''' <summary>
    ''' Needs the PostRough permission on the journal class. The held journal's balance is
    ''' recalculated before it is posted, and the alert links to the new posting. For example,
    ''' posting 1234 gives a link with id=1234 and the text "Held journal 1234 has been posted".
    ''' </summary>
    Protected Sub Launch_Post_Rough_A_Held_Journal(HoldNumber As Integer, triggerRefresh As Boolean)
        Try
            If Permission.isPermited("velvatix.BO.LA.J.PostRough") Then
                Dim rj As BO.LA.J = BO.LA.J.GetHoldJ(HoldNumber)
                rj.RecalculateBalance()
                Dim PostingNumber As Integer = rj.PostRough(False)
                Dim pArg As velvatixCmdArgs = velvatixCmdArgs.NewArgsFromURLLink("lanletec://JQ?id=" & PostingNumber)
                pArg.Caption = "Journal Posting"
                pArg._OriginalText = "Held journal {0} has been posted"
                pArg._AlertText = String.Format(SatResourceProxy.ResStr(pArg._OriginalText), PostingNumber)
                Alert(pArg)
            Else
                SendMsg("You can not post rough ledger journals")
            End If

        Catch ex As Exception
            Alert(ex.CreateVelvatixCmdArg)
        End Try
    End Sub

    ''' <summary>
    ''' Same steps as the rough variant under the Post permission, but the result is reported as a
    ''' plain message with no link.
    ''' </summary>
    Protected Sub Launch_Post_A_Held_Journal(HoldNumber As Integer, triggerRefresh As Boolean)
        Try
            If Permission.isPermited("velvatix.BO.LA.J.Post") Then
                Dim rj As BO.LA.J = BO.LA.J.GetHoldJ(HoldNumber)
                rj.RecalculateBalance()
                Dim PostingNumber As Integer = rj.Post(False)
                SendMsg("Held journal {0} has been posted", PostingNumber)
            Else
                SendMsg("You can not post ledger journals")
            End If

        Catch ex As Exception
            SendMsg(ex)
        End Try
    End Sub

    'Run aplication base on command Run and argument
    Protected Friend Sub RunExternalApplication(dic As Dictionary(Of String, String), Optional NoConfirmation As Boolean = False)
        Try
            ' The program is the dictionary's default value. A leading "My Documents\" is replaced
            ' by the user's documents folder; for example, "My Documents\tools\a.exe" becomes that
            ' folder followed by "\tools\a.exe".
            Dim installed_Process As String = dic.DefaultValue
            If String.IsNullOrEmpty(installed_Process) Then
                Alert(velvatixCmdArgs.NewTextAlert("Command 'Run' requires at least one parameter - program to run"))
                Return
            ElseIf installed_Process.MatchesRegExp("^My Documents\\", True) Then
                installed_Process = Regex.Replace(installed_Process, "^My Documents", My.Computer.FileSystem.SpecialDirectories.MyDocuments)
            End If

            Dim arguments As String = String.Empty
            ' Every entry with a non-empty key other than "confirm" adds its value, in dictionary
            ' order, and values containing spaces are quoted. For example, file="a b.txt" and
            ' mode=x give the arguments " "a b.txt" x".
            For Each pair As KeyValuePair(Of String, String) In dic
                If Not String.IsNullOrEmpty(pair.Key) AndAlso Not pair.Key.MatchesRegExp("^confirm$", True) Then
                    If pair.Value.Contains(" ") Then
                        arguments &= (" """ & pair.Value & """")
                    Else
                        arguments &= " " & pair.Value
                    End If
                End If
            Next
            ' With a "confirm" key the program starts only after OK; a cancel does nothing.
            If dic.ContainsKey("confirm") Then
                If MsgBox.Confirm(dic("confirm")) = Windows.Forms.DialogResult.OK Then
                    Process_Launcher.Process_Start(installed_Process, arguments)
                    Alert(velvatixCmdArgs.NewTextAlert("Launching {0}", installed_Process))
                End If
            Else
                Process_Launcher.Process_Start(installed_Process, arguments)
                Alert(velvatixCmdArgs.NewTextAlert("Launching {0}", installed_Process))
            End If
        Catch ex As Exception
            SendMsg(ex)
        End Try
    End Sub

    Private Sub RunDrillDown(dic As Dictionary(Of String, String))
        Try
            ' The query code is the default value. A code not found in QDInfoList returns
            ' silently.
            Dim Name As String = dic.DefaultValue
            If String.IsNullOrEmpty(Name) Then
                Alert(velvatixCmdArgs.NewTextAlert("Command 'Drill' requires at least one parameter - query to run"))
                Return
            End If
            Dim query As BO.SQLBuilder.QD
            Dim _qdInfo As BO.SQLBuilder.QDinfo = Nothing
            If Not BO.SQLBuilder.QDInfoList.ContainsCode(Name, _qdInfo) Then Return
            Dim pDic As Dictionary(Of String, String) = New Dictionary(Of String, String)()
            For Each pair As KeyValuePair(Of String, String) In dic
                ' Only P0 to P9 and P10, in any case, are passed on, upper-cased; for example,
                ' p3=North becomes P3=North and P11 is dropped.
                If pair.Key.MatchesRegExp("^P10$|^P[0-9]$", True) Then
                    pDic.Add(pair.Key.ToUpper, pair.Value)
                End If
            Next
            query = BO.SQLBuilder.QD.GetQD(Name)
            query.DecorateFilters(pDic)
            ' The filtered query object itself is sent to the host for the analyser view.
            SendCmd(New velvatixCmdArgs With {._shortCut = "AnalyserUI", ._bo = query}, Nothing)
        Catch ex As Exception
            SendMsg(ex)
        End Try
    End Sub

    Private Sub RunReport(dic As Dictionary(Of String, String), Optional ByVal dataset As Object = Nothing)
        Try
            ' The default value is either a stored query code or, when no query has that code, a
            ' template name.
            Dim qdid As String = dic.DefaultValue
            If String.IsNullOrEmpty(qdid) Then
                Alert(velvatixCmdArgs.NewTextAlert("'Report' command required query id or template name. Ex lanletec://report?qdid=QDCode&Px=drillvalue&target=excel"))
                Return
            End If

            Dim filters As Dictionary(Of String, String) = New Dictionary(Of String, String)()
            ' All keys become filters. P0 to P10 are upper-cased, and when two keys map to the
            ' same filter name the first one kept wins.
            For Each pair As KeyValuePair(Of String, String) In dic
                If pair.Key.MatchesRegExp("^P10$|^P[0-9]$", True) Then
                    If Not filters.ContainsKey(pair.Key.ToUpper) Then
                        filters.Add(pair.Key.ToUpper, pair.Value)
                    End If
                Else
                    If Not filters.ContainsKey(pair.Key) Then
                        filters.Add(pair.Key, pair.Value)
                    End If
                End If
            Next
            Dim template As String = String.Empty
            If dic.ContainsKey("template") Then template = dic("template")
            ' The template comes from the "template" key, passed through Nz together with qdid.
            template = Nz(template, qdid)
            Dim target As String = String.Empty
            ' The output target comes from "target", otherwise from "output".
            If dic.ContainsKey("target") Then target = dic("target") Else If dic.ContainsKey("output") Then target = dic("output")

            Dim _qdInfo As BO.SQLBuilder.QDinfo = Nothing
            ' Known query: "excel", "xls" and "xl" write a workbook file, "pdf" and "print" both
            ' save a PDF, and "word" or "w" writes an RTF file. Any other target opens the grid
            ' view "DGUI" with the filtered query. No target opens "QDEX". Each renderer receives
            ' q.Clone() rather than q.
            If BO.SQLBuilder.QDInfoList.ContainsCode(qdid, _qdInfo) Then
                Dim q As BO.SQLBuilder.QD = BO.SQLBuilder.QD.GetQD(qdid)
                If Not String.IsNullOrEmpty(target) Then
                    Select Case target.ToLower

                        Case "excel", "xls", "xl"
                            Dim _output As String = FlexelReporter.CreateReport(q.Clone(), template, filters)
                            Alert(velvatixCmdArgs.NewFileAlert(_output))

                        Case "pdf"
                            Dim xlsapp As FlexCel.XlsAdapter.XlsFile = Nothing
                            FlexelReporter.CreateReportInMemory(xlsapp, q.Clone(), template, filters)
                            Dim _output As String = xlsapp.SaveAsPdf(template)
                            Alert(velvatixCmdArgs.NewFileAlert(_output))
                        Case "word", "w"
                            RtfReporter.CreateReport(q.Clone(), template, filters)
                            Alert(velvatixCmdArgs.NewFileAlert(RtfRepository.GetReportFileName(template)))
                        Case "print"
                            Dim xlsapp As FlexCel.XlsAdapter.XlsFile = Nothing
                            FlexelReporter.CreateReportInMemory(xlsapp, q.Clone(), template, filters)
                            Dim _output As String = xlsapp.SaveAsPdf(template)
                            Alert(velvatixCmdArgs.NewFileAlert(_output))
                        Case Else
                            q.DecorateFilters(filters)
                            SendCmd(New velvatixCmdArgs With {._shortCut = "DGUI", ._bo = q, ._RelatedData = dic})

                    End Select
                Else
                    q.DecorateFilters(filters)
                    SendCmd(New velvatixCmdArgs With {._shortCut = "QDEX", ._bo = q, ._RelatedData = dic})
                End If
            Else
                If Not String.IsNullOrEmpty(target) Then
                    Dim data As New List(Of DataTable)
                    ' Without a query the data comes from the dataset. A DataTable gives one
                    ' table, a MasterDetailSet gives master then detail, any other object gives
                    ' one empty table named "dummy", and Nothing gives an empty list.
                    If Not dataset Is Nothing Then
                        If TypeOf dataset Is DataTable Then
                            data.Add(dataset)
                        ElseIf TypeOf dataset Is BO.MasterDetailSet Then
                            data.Add(CType(dataset, BO.MasterDetailSet)._master)
                            data.Add(CType(dataset, BO.MasterDetailSet)._detail)
                        Else
                            Dim dummy As New DataTable("dummy")
                            data.Add(dummy)
                        End If
                    End If


                    Select Case target.ToLower

                        Case "excel", "xls", "xl"
                            Dim _output As String = FlexelReporter.CreateReport(data, template, filters)
                            Alert(velvatixCmdArgs.NewFileAlert(_output))
                        Case "pdf"
                            Dim xlsapp As FlexCel.XlsAdapter.XlsFile = Nothing
                            FlexelReporter.CreateReportInMemory(xlsapp, data, template, filters)
                            Dim _output As String = xlsapp.SaveAsPdf(template)
                            Alert(velvatixCmdArgs.NewFileAlert(_output))
                        Case "word", "w"
                            RtfReporter.CreateReport(data, template, filters)
                            Alert(velvatixCmdArgs.NewFileAlert(RtfRepository.GetReportFileName(template)))
                        Case Else
                            Dim xlsapp As FlexCel.XlsAdapter.XlsFile = Nothing
                            FlexelReporter.CreateReportInMemory(xlsapp, data, template, filters)
                            Dim _output As String = xlsapp.SaveAsPdf(template)
                            ' Unknown targets render a PDF and open it in the PDF viewer part,
                            ' whose shortcut is the leaf of that type's schema name.
                            SendCmd(New velvatixCmdArgs(Leaf(GetType(PDFViewUC).ToClassSchemaName()), _output) With {.IsUCPart = True})
                    End Select
                Else
                    ' Without a target, only a question about the wanted output is alerted.
                    Alert(velvatixCmdArgs.NewTextAlert("Where do you want to target the report? excel/pdf/viewer?"))
                End If

            End If
        Catch ex As Exception
            Alert(ex.CreateVelvatixCmdArg)
        End Try
    End Sub

    ''' <summary>
    ''' Runs each row's "Sql" text against the command's connection and collects one line per row,
    ''' either the affected count or the error. A failing row does not stop later rows. The lines
    ''' are sent as one message; a Nothing table sends nothing.
    ''' </summary>
    Protected Friend Sub RunSqlScript(info As velvatix.BO.CMDInfo, ScriptData As DataTable)
        If Not velvatix.BO.CMDInfo.CanRunScript Then
            MsgBox.Confirm(SatResourceProxy.ResStr("You have no permission to run script. Please contact System Administrator"))
            Return
        End If
        Dim DB As String = String.Empty

        Dim errors As New List(Of String)

        If Not ScriptData Is Nothing Then
            Dim dtColumns As Dictionary(Of String, Integer) = ScriptData.MyColumns()

            If dtColumns.ContainsKey("Sql") Then
                For Each row As DataRow In ScriptData.Rows
                    Dim Descriptn As String = String.Empty
                    ' "Descriptn" is optional and labels each result line. For example, "Close
                    ' period" with 3 affected rows gives "Close period. Affected 3 records".
                    If dtColumns.ContainsKey("Descriptn") Then Descriptn = DNz(row(dtColumns("Descriptn")), String.Empty)
                    Try
                        Dim SqlLine As String = DNz(row(dtColumns("Sql")), String.Empty)
                        info.Log(SqlLine)
                        ' The connection string is resolved again for every row from the command's
                        ' DbConnection setting.
                        Dim ConStr As String = CONInfo.Get_Connection(info.DbConnection)
                        Dim ret As Integer = SQLCommander.RunInsertUpdate(SqlLine, ConStr, 0)
                        errors.Add(String.Format(SatResourceProxy.ResStr("{0}. Affected {1} records"), Descriptn, ret))

                    Catch ex As Exception
                        errors.Add(String.Format(SatResourceProxy.ResStr("Execute '{0}' failed: {1}"), Descriptn, ex.Message))
                        info.Log(ex.Message)
                        TextLogger.Log(ex)
                    End Try
                Next
            Else
                errors.Add(SatResourceProxy.ResStr("SQL column is not defined yet. Check your transformation template"))
            End If
        End If
        If errors.Count > 0 Then SendMsg(String.Join(Environment.NewLine, errors.ToArray))
    End Sub


    ''' <summary>
    ''' A command with no CmdSequence acts as a group: each of its sub-commands runs in turn with
    ''' fixedPara. A command with a sequence runs by itself. Errors are shown and logged here
    ''' instead of reaching the caller.
    ''' </summary>
    Protected Sub RunUserDefinedCommand(Info As velvatix.BO.CMDInfo, params As Dictionary(Of String, String), data As DataTable)

        Try
            If Info Is Nothing OrElse String.IsNullOrEmpty(Info.CmdId) Then Return

            If String.IsNullOrEmpty(Info.CmdSequence) Then

                'In Single command there is no more need
                Dim lst As List(Of velvatix.BO.CMDInfo) = BO.CMDInfoList.GetSubCMDInfos(Info.CmdId)
                Dim fixedPara As Dictionary(Of String, String) = params.CloneDic
                For Each subInfo As velvatix.BO.CMDInfo In lst
                    LaunchOne(subInfo, fixedPara, data)
                Next

            Else
                LaunchOne(Info, params, data)
            End If

        Catch ex As Exception
            MsgBox.ShowError(ex)
            TextLogger.Log(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Only status 0 runs. "Update" and "Amend" update objects without a template, "Mail" sends
    ''' mail, and "Params" goes to AskParameters, which throws in the base class. Any other command
    ''' is template-based when a Template is set, otherwise it becomes a link.
    ''' </summary>
    Private Sub LaunchOne(Info As velvatix.BO.CMDInfo, ByRef params As Dictionary(Of String, String), data As DataTable)
        If Info.Status <> 0 Then Return

        Dim Cmd As String = Info.MyCommand()

        If Cmd.MatchesRegExp("^Update$|^Amend$", True) Then
            UpdateObjectsWithoutTemplate(Info, params)

        ElseIf Cmd.MatchesRegExp("^Mail$", True) Then
            GenerateMailDDB(Info, params, data)

        ElseIf Cmd.MatchesRegExp("^Params$", True) Then
            AskParameters(Info, params)

        Else
            If Not String.IsNullOrEmpty(Info.Template) Then
                ' Without data the fake dataset stands in, so template commands can run without
                ' source rows.
                If data Is Nothing Then
                    RunTemplateBaseCommand(Info, DataSetFactory.GetFakeDataset(), params)
                Else
                    ' An unnamed table gets the name "TableNameNotDefined" before it is passed to
                    ' the template.
                    If String.IsNullOrEmpty(data.TableName) Then
                        data.TableName = "TableNameNotDefined"
                    End If
                    Dim lst As New List(Of DataTable)
                    lst.Add(data)
                    RunTemplateBaseCommand(Info, lst, params)
                End If
            Else
                'if not template base command
                RunNonTemplateBasedCommand(Info, params)

            End If
        End If
    End Sub

    ''' <summary>
    ''' Builds a one-row table named after the leaf of CmdContext. Its columns come from the
    ''' command's parameters, filled from the user's entries. The table is dispatched as the
    ''' command's data unless the command contains RunCmd, and the mail profile then runs with the
    ''' same entries.
    ''' </summary>
    Private Sub UpdateObjectsWithoutTemplate(Info As velvatix.BO.CMDInfo, params As Dictionary(Of String, String))


        Dim Cmd As String = Info.MyCommand()

        Dim NewEntry As New Dictionary(Of String, String)


        If Not params Is Nothing Then
            For Each pair As KeyValuePair(Of String, String) In params
                NewEntry.Add(pair.Key, pair.Value)
            Next
        End If

        ' When the command needs input, the dialog replaces NewEntry with its own dictionary.
        If Info.NeedToAskUser = True Then
            If Not UserProvidedParameters(Info, NewEntry) Then Return
        End If

        Dim dt As New DataTable
        dt.TableName = Info.CmdContext.Leaf

        Dim dic As Dictionary(Of String, String) = Info.ParseAndMergeParams(Nothing)


        For Each pair As KeyValuePair(Of String, String) In dic
            ' A value such as "[Amount]" takes its default from the entry "Amount", or "amount" if
            ' only the lower-case key exists. When neither exists the column has no default.
            If pair.Value.MatchesRegExp("\[[^\[\]]+\]") Then
                Dim key As String = Regex.Replace(pair.Value, "\[|\]", String.Empty)
                Dim col As New DataColumn(pair.Key, GetType(String))
                If NewEntry.ContainsKey(key) Then
                    col.DefaultValue = NewEntry(key)
                ElseIf NewEntry.ContainsKey(key.ToLower) Then
                    col.DefaultValue = NewEntry(key.ToLower)
                End If
                dt.Columns.Add(col)
            ElseIf pair.Value.MatchesRegExp("P10|P[0-9]") Then
                ' "P10|P[0-9]" tries P10 first, so "P10" is one token and not P1 followed by "0".
                ' For example, "P1 approved" with P1=Ok becomes "Ok approved".
                Dim mat As MatchCollection = Regex.Matches(pair.Value, "P10|P[0-9]")

                Dim col As New DataColumn(pair.Key, GetType(String))
                Dim val As String = pair.Value
                For Each m As Match In mat
                    If NewEntry.ContainsKey(m.Value.ToUpper) Then
                        val = val.Replace(m.Value.ToUpper, NewEntry(m.Value.ToUpper)).Trim()
                    End If

                Next
                col.DefaultValue = val
                dt.Columns.Add(col)
            Else
                ' Any other value is used literally as the column default.
                Dim col As New DataColumn(pair.Key, GetType(String))
                col.DefaultValue = pair.Value
                dt.Columns.Add(col)
            End If

        Next

        ' NewRow takes each column's DefaultValue, so adding this one row turns the defaults into
        ' the row's values.
        Dim newRow As DataRow = dt.NewRow()
        dt.Rows.Add(newRow)

        If Not Cmd.MatchesRegExp("RunCmd", True) Then
            LaunchLanletecCommand(Info, dt, NewEntry)
        End If


        'Mail
        Info.SendMail_DataTable(NewEntry, dt)
    End Sub

    ''' <summary>
    ''' The command text is decorated with the user's entries and run as a link unless the command
    ''' contains RunCmd. The mail profile then runs with the same entries and no data.
    ''' </summary>
    Private Sub RunNonTemplateBasedCommand(Info As velvatix.BO.CMDInfo, params As Dictionary(Of String, String))

        Dim Cmd As String = Info.MyCommand()
        Dim NewEntry As New Dictionary(Of String, String)

        If Not params Is Nothing Then
            For Each pair As KeyValuePair(Of String, String) In params
                NewEntry.Add(pair.Key, pair.Value)
            Next
        End If

        If Info.NeedToAskUser() = True Then
            If Not UserProvidedParameters(Info, NewEntry) Then Return
        End If

        Dim link As String = Info.CmdText
        link = link.DecorateWithDictionary(NewEntry)
        If Not Cmd.MatchesRegExp("RunCmd", True) Then RunURLCommand(velvatixCmdArgs.NewArgsFromURLLink(link))
        Info.SendMail(NewEntry, Nothing)

    End Sub


    ''' <summary>
    ''' Object-list version of the group or single dispatch. It has no Try, so errors reach the
    ''' caller.
    ''' </summary>
    Protected Sub RunUserDefinedCommand(Info As velvatix.BO.CMDInfo, sources As List(Of Object))
        If Info Is Nothing OrElse String.IsNullOrEmpty(Info.CmdId) Then Return

        If String.IsNullOrEmpty(Info.CmdSequence) Then
            'In Single command there is no more need
            Dim lst As List(Of velvatix.BO.CMDInfo) = BO.CMDInfoList.GetSubCMDInfos(Info.CmdId)
            For Each subInfo As velvatix.BO.CMDInfo In lst
                LaunchOne(subInfo, sources)
            Next

        Else
            LaunchOne(Info, sources)
        End If
    End Sub

    ''' <summary>
    ''' Here "Update" fills a table from object properties and "Amend" writes values into the
    ''' objects. There is no "Params" branch, so such a command takes the template or link path.
    ''' </summary>
    Private Sub LaunchOne(info As CMDInfo, sources As List(Of Object))
        If info.Status <> 0 Then Return

        Dim Cmd As String = info.MyCommand()

        If Cmd.MatchesRegExp("^Update$", True) Then
            UpdateObjectsWithoutTemplate(info, sources)
        ElseIf Cmd.MatchesRegExp("^Amend$", True) Then
            AmendObjects(info, sources)
        ElseIf Cmd.MatchesRegExp("^Mail$", True) Then
            GenerateMailForUISheet(info, sources, Nothing)
        Else
            If Not String.IsNullOrEmpty(info.Template) Then
                RunTemplateBaseCommand(info, sources)
            Else
                'if not template base command
                RunNonTemplateBasedCommand(info, sources)

            End If
        End If
    End Sub
    ''' <summary>
    ''' Builds one row per source object. A "[Prop]" column is filled by reading that property
    ''' through a late-bound Get. Literal and P-token columns carry their defaults, and P tokens are
    ''' replaced only when the dialog returned values. An object whose property read fails is
    ''' skipped, and the table is then dispatched with the params.
    ''' </summary>
    Private Sub UpdateObjectsWithoutTemplate(Info As velvatix.BO.CMDInfo, sources As List(Of Object))

        Dim Cmd As String = Info.MyCommand()
        Dim params As Dictionary(Of String, String) = Nothing
        If Info.NeedToAskUser = True Then
            If Not UserProvidedParameters(Info, params) Then Return
        End If

        Dim dt As New DataTable
        dt.TableName = Info.CmdContext.Leaf

        Dim dic As Dictionary(Of String, String) = Info.ParseAndMergeParams(Nothing)

        Dim colDic As New Dictionary(Of String, String)
        For Each pair As KeyValuePair(Of String, String) In dic
            If pair.Value.MatchesRegExp("\[[^\[\]]+\]") Then
                Dim key As String = Regex.Replace(pair.Value, "\[|\]", String.Empty)
                Dim col As New DataColumn(pair.Key, GetType(String))
                dt.Columns.Add(col)
                ' Remembers which property feeds each bracketed column.
                colDic.Add(col.ColumnName, key)
            ElseIf pair.Value.MatchesRegExp("P10|P[0-9]") Then
                Dim mat As MatchCollection = Regex.Matches(pair.Value, "P10|P[0-9]")

                Dim col As New DataColumn(pair.Key, GetType(String))
                Dim val As String = pair.Value
                For Each m As Match In mat
                    If params IsNot Nothing AndAlso params.ContainsKey(m.Value.ToUpper) Then
                        val = val.Replace(m.Value.ToUpper, params(m.Value.ToUpper)).Trim()
                    End If

                Next
                col.DefaultValue = val
                dt.Columns.Add(col)
            Else
                Dim col As New DataColumn(pair.Key, GetType(String))
                col.DefaultValue = pair.Value
                dt.Columns.Add(col)
            End If
        Next
        Dim columndic As Dictionary(Of String, Integer) = dt.MyColumns
        For Each item In sources
            Try
                Dim newRow As DataRow = dt.NewRow()
                For Each col As KeyValuePair(Of String, Integer) In columndic
                    If colDic.ContainsKey(col.Key) Then
                        Dim pname As String = colDic(col.Key)
                        ' CStr converts the property value to text for the string column.
                        Dim val As String = CStr(CallByName(item, pname, CallType.Get))
                        newRow(col.Value) = val
                    End If
                Next
                dt.Rows.Add(newRow)
            Catch ex As Exception

            End Try

        Next
        LaunchLanletecCommand(Info, dt, params)

    End Sub

    ''' <summary>
    ''' The link is decorated first with the first object's properties, as returned by
    ''' Obj2Dictionary, and then with the dialog's values. Later objects in the list do not affect
    ''' it.
    ''' </summary>
    Private Sub RunNonTemplateBasedCommand(Info As velvatix.BO.CMDInfo, data As List(Of Object))
        Dim Cmd As String = Info.MyCommand()

        Dim params As Dictionary(Of String, String) = Nothing
        If Info.NeedToAskUser() = True Then
            If Not UserProvidedParameters(Info, params) Then Return
        End If
        Dim link As String = Info.CmdText
        If data.Count > 0 Then
            Dim tableEntry As Dictionary(Of String, String) = BOFactory.Obj2Dictionary(data(0))
            link = link.DecorateWithDictionary(tableEntry)
        End If
        link = link.DecorateWithDictionary(params)
        If Not Cmd.MatchesRegExp("RunCmd", True) Then RunURLCommand(velvatixCmdArgs.NewArgsFromURLLink(link))

    End Sub
    ''' <summary>
    ''' The text after the first "?" of CmdText is split into property/value pairs. A value that
    ''' names a key returned by the dialog takes the dialog's value instead. For example, Status
    ''' mapped to P1 with P1=Closed sets Status to "Closed" on every object in the list.
    ''' </summary>
    Private Sub AmendObjects(Info As velvatix.BO.CMDInfo, data As List(Of Object))
        Dim params As Dictionary(Of String, String) = Nothing
        Dim proDic As Dictionary(Of String, String) = Regex.Match(Info.CmdText, "(?<=\?).+").Value.SplitToParaDic(True)
        If Info.NeedToAskUser = True Then
            If Not UserProvidedParameters(Info, params) Then Return
        End If

        For Each pair As KeyValuePair(Of String, String) In proDic
            If params IsNot Nothing AndAlso params.ContainsKey(pair.Value) Then
                velvatix.BO.UpdateCmd.Update(DirectCast(data, IEnumerable), pair.Key, params(pair.Value))
            Else
                velvatix.BO.UpdateCmd.Update(DirectCast(data, IEnumerable), pair.Key, pair.Value)
            End If

        Next

    End Sub

    ''' <summary>
    ''' Opens the parameter dialog seeded with the command and the current params. On OK the
    ''' caller's variable is replaced by the dialog's dictionary, through ByRef, so a Nothing params
    ''' becomes a filled one. On cancel a cancel alert is raised, False is returned, and params is
    ''' left as it was.
    ''' </summary>
    Protected Function UserProvidedParameters(info As velvatix.BO.CMDInfo, ByRef params As Dictionary(Of String, String)) As Boolean
        Using dlg As New CmdParameterDlg(info, params)
            If dlg.ShowDialog = Windows.Forms.DialogResult.OK Then
                params = dlg.dic
                Return True
            Else
                Alert(velvatixCmdArgs.NewTextAlert("Cancel command '{0}'", info.Descriptn))
                Return False
            End If
        End Using
    End Function
    ''' <summary>
    ''' Converts the object list to one table named after the leaf of CmdContext and continues in
    ''' the table overload.
    ''' </summary>
    Protected Sub RunTemplateBaseCommand(Info As velvatix.BO.CMDInfo, data As List(Of Object), Optional params As Dictionary(Of String, String) = Nothing)
        Dim dt As DataTable = BO.List2Table.CreateTable(data, "")
        dt.TableName = Info.CmdContext.Leaf
        Dim srcs As New List(Of DataTable)
        srcs.Add(dt)
        RunTemplateBaseCommand(Info, srcs, params)
    End Sub
    ''' <summary>
    ''' With SaveReport the template is rendered in memory and output by ReportOutput. "xl", "xls",
    ''' "excel", "x" and "y" give Excel; "doc", "word" and "w" give an RTF file; "pdf" and "p" give
    ''' PDF; anything else opens the preview. Without SaveReport the template transforms the data
    ''' into a table, which is previewed when there is no CmdText, or otherwise launched as the
    ''' command's data.
    ''' </summary>
    Protected Sub RunTemplateBaseCommand(Info As velvatix.BO.CMDInfo, SourceData As List(Of DataTable), Optional params As Dictionary(Of String, String) = Nothing)


        Me.Cursor = Cursors.WaitCursor
        Dim TemplateName As String = Info.GetTemplateName
        Dim disPara As Dictionary(Of String, String) = params.CloneDic
        If Info.NeedToAskUser = True Then
            If Not UserProvidedParameters(Info, disPara) Then
                ' A cancelled dialog restores the cursor before returning.
                Me.Cursor = Cursors.Arrow
                Return
            End If
        End If

        If Info.SaveReport = True Then
            Dim xls As FlexCel.XlsAdapter.XlsFile = Nothing

            FlexelReporter.CreateReportInMemory(xls, SourceData, TemplateName, disPara)
            Select Case Info.ReportOutput.ToLower
                Case "xl", "xls", "excel", "x", "y"
                    xls.OutputXls(Me, TemplateName, "", "Excel")

                Case "doc", "word", "w"
                    Dim _output As String = RtfReporter.CreateReport(SourceData, TemplateName, disPara)
                    Alert(velvatixCmdArgs.NewFileAlert(_output))
                Case "pdf", "p"
                    xls.OutputXls(Me, TemplateName, "", "Pdf")

                Case Else
                    xls.OutputXls(Me, TemplateName, "", "Preview")

            End Select
        Else

            '3. Createing report
            Me.Cursor = Cursors.WaitCursor
            Dim dt As DataTable = FlexcelTransformer.Transform(SourceData, TemplateName, Info.NameRange, disPara)
            If String.IsNullOrEmpty(Info.CmdText) Then
                Using dlg As New PreviewDataTable(dt, String.Empty, String.Empty)
                    dlg.ShowDialog()
                End Using
            Else
                ' This check is an exact, case-sensitive "RunCmd", unlike the regex checks in the
                ' other command paths.
                If Not Info.MyCommand.Equals("RunCmd") Then
                    LaunchLanletecCommand(Info, dt, disPara)
                End If

            End If
        End If
        Me.Cursor = Cursors.Arrow
    End Sub

    ''' <summary>
    ''' Has the FormClosingEventHandler signature so it can be passed to SendCmd; it refreshes this
    ''' part when the launched form closes.
    ''' </summary>
    Protected Overridable Sub RefreshUICallBack(Sender As Object, e As System.Windows.Forms.FormClosingEventArgs)
        RefreshUCPart()
    End Sub

    ''' <summary>
    ''' The base class rejects parameter commands with a business rule exception; dashboard and form
    ''' parts override this.
    ''' </summary>
    Protected Overridable Sub AskParameters(Info As BO.CMDInfo, params As Dictionary(Of String, String))
        ExceptionThower.BusinessRuleStop(SatResourceProxy.ResStr("Parameters command only used for dashboard and form"))
    End Sub

    ''' <summary>
    ''' Empty hook, called first in OnNavigatedFrom, before the layout and variables are saved.
    ''' </summary>
    Protected Overridable Sub SetOutputArgs()

    End Sub
#End Region


#Region " Extended Properties for parts "
    ''' <summary>
    ''' Starts from the part's non-empty arguments, or an empty dictionary when there are none, and
    ''' merges in the part variables. Tooltip links are decorated with this result.
    ''' </summary>
    Public Overridable Function GetPartDictionary() As Dictionary(Of String, String)
        Dim dic As New Dictionary(Of String, String)
        If _args IsNot Nothing Then
            dic = _args.GetNonEmptyDictionary
        End If

        If _partVariables IsNot Nothing Then
            dic.Merge(_partVariables)
        End If

        Return dic
    End Function
    ''' <summary>
    ''' Creates the dictionary on first use, so callers such as SaveVariables never receive Nothing.
    ''' </summary>
    Protected Overridable Function GetPartVariables() As Dictionary(Of String, String)
        If _partVariables Is Nothing Then _partVariables = New Dictionary(Of String, String)
        Return _partVariables
    End Function
    ''' <summary>
    ''' Reads only the part's constructor arguments, not its variables. For example, ("mode", "I")
    ''' on a part without arguments returns "I".
    ''' </summary>
    Protected Function MyVariableByName(varName As String, EmptyValue As String) As String
        If _args IsNot Nothing Then
            Return _args.GetValueByKey(varName, EmptyValue)
        Else
            Return EmptyValue
        End If
    End Function

    ''' <summary>
    ''' Stays Nothing until GetPartVariables or RestoreVariables sets it.
    ''' </summary>
    Dim _partVariables As Dictionary(Of String, String)
    ''' <summary>
    ''' The file is "Vars_" followed by the layout code, inside the variables folder, so parts that
    ''' share a layout code share one file.
    ''' </summary>
    Private Function GetVariablesFileName() As String
        Dim folder As String = FileRepository.GetVariablesFolder
        Dim fileName As String = $"Vars_{GetLayoutCode}"
        Return My.Computer.FileSystem.CombinePath(folder, fileName)
    End Function

    ''' <summary>
    ''' Writes the variables only when there are any, replacing the file's contents. An empty
    ''' dictionary leaves an earlier file as it was. Errors are logged and not thrown.
    ''' </summary>
    Private Sub SaveVariables()
        Try
            Dim pv As Dictionary(Of String, String) = GetPartVariables()
            If pv.Count > 0 Then
                Dim fileName As String = GetVariablesFileName()
                My.Computer.FileSystem.WriteAllText(fileName, pv.Base64Serializer, False)
                If Helper.Context.velvatixContext.DebugMode Then TextLogger.Log("Save Variables :{0}", pv.DumpToString)
            End If
        Catch ex As Exception
            TextLogger.Log(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Reads and deserializes the variables file into _partVariables. A missing or unreadable file
    ''' is logged, and the current dictionary is kept.
    ''' </summary>
    Protected Overridable Sub RestoreVariables()
        Try
            Dim fileName As String = GetVariablesFileName()
            _partVariables = CType(My.Computer.FileSystem.ReadAllText(fileName).Base64DeSerializer, Dictionary(Of String, String))

            If Helper.Context.velvatixContext.DebugMode Then TextLogger.Log("Restore Variables :{0}", GetPartVariables.DumpToString)
        Catch ex As Exception
            TextLogger.Log(ex)

        End Try

    End Sub
#End Region

    ''' <summary>
    ''' Empty hook that subclasses override to react to key presses passed to the part.
    ''' </summary>
    Public Overridable Sub AppKeyDown(sender As Object, e As KeyEventArgs)

    End Sub

End Class
