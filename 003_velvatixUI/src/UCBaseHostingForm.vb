' Shows one UCBase part in its own window, outside the main shell, either modal or modeless, and
' turns the part's document actions into bar buttons. LaunchDialog builds the part from command
' arguments, checks permission and passes it to ShowPart, which creates the window, sizes it to
' the part, attaches the closing handler and callback, and shows it. Host requests made through
' this window (alerts, finding parts, launching commands) are passed on to the start form stored
' in the CSLA local context under "theStartForm". On closing, the part is notified and its return
' object is kept in _retObject before the optional callback runs.
Imports DevExpress.XtraBars.Docking2010.Views.WindowsUI
Imports velvatix.helper
Imports DevExpress.XtraBars
Public Class UCBaseHostingForm : Inherits DevExpress.XtraEditors.XtraForm : Implements IContainerHost
    ''' <summary>
    ''' Filled in FormClosing from the part's ReturnObject, so it holds the result only after the
    ''' window has started closing.
    ''' </summary>
    Public _retObject As Object
    ''' <summary>
    ''' True when ShowPart opened the window with ShowDialog.
    ''' </summary>
    Public _dialogMode As Boolean

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Private Shared Sub ShowPartFormWithoutActionBar(ByVal part As UCBase, _
                                         Optional ByVal pCmd As String = "", _
                                         Optional ByVal FormClosingHandler As FormClosingEventHandler = Nothing, _
                                         Optional ByVal pUpdateUIDelegate As CallBackDelegate = Nothing)

        If part Is Nothing Then Exit Sub
        If part.isPermited = False Then
            GetStartForm.Alert(velvatixCmdArgs.NewTextAlert(SatResourceProxy.ResStr("Function : {0} is not accessible."), part.PartTitle))
            Exit Sub
        End If

        ' Only permitted parts reach this point, so refused attempts are alerted but not written
        ' as activity.
        BO.PS.UTR.WriteActivityEvent(Context.velvatixContext.CurrentUserCode(), part.PartTitle, "", "")
        ShowPart(part, False, Nothing, pCmd, FormClosingHandler, pUpdateUIDelegate)
    End Sub


    ''' <summary>
    ''' Runs at the end of FormClosing, after _retObject is set, so the callback can read the
    ''' result.
    ''' </summary>
    Private _callBackDelegate As CallBackDelegate = Nothing
    Public Shared Sub LaunchDialog(ByVal args As velvatixCmdArgs, ByVal handler As FormClosingEventHandler)
        Try
            Dim ucpart As UCBase = UCPartFactory.GetPart(args)
            If ucpart Is Nothing Then Exit Sub
            If ucpart.isPermited = False Then
                GetStartForm()?.Alert(velvatixCmdArgs.NewTextAlert(SatResourceProxy.ResStr("Function : {0} is not accessible."), ucpart.PartTitle))
                Exit Sub
            End If
            ' Modal when the "dialog" key is "Y" (default "N") or _window is "Dialog" in any case;
            ' for example, _window "dialog" with no key opens a modal window.
            ShowPart(ucpart, args.GetValueByKey("dialog", "N") = "Y" OrElse String.Equals(args._window, "Dialog", StringComparison.OrdinalIgnoreCase), Nothing, "", handler)
        Catch ex As Exception
            ' A failure while building or showing the part is reported through the start form
            ' instead of being thrown to the caller.
            GetStartForm.Alert(ex.CreateVelvatixCmdArg())
        End Try
    End Sub

    Private Shared Sub ShowPart(ByVal part As UCBase, _
                         ByVal DialogMode As Boolean, _
                         ByVal location As Point, _
                         Optional ByVal pCmd As String = "", _
                         Optional ByVal FormClosingHandler As FormClosingEventHandler = Nothing, _
                         Optional ByVal pUpdateUIDelegate As CallBackDelegate = Nothing)

        With New UCBaseHostingForm
            ._callBackDelegate = pUpdateUIDelegate
            ' Added before the window is shown, so the caller's handler also sees this window's
            ' closing.
            If Not FormClosingHandler Is Nothing Then AddHandler .FormClosing, FormClosingHandler

            .Cursor = Cursors.WaitCursor
            ._dialogMode = DialogMode
            ' Each side gets 20 pixels more than the part; a 400 by 300 part gives a 420 by 320
            ' window.
            .Width = part.Width + 20
            .Height = part.Height + 20
            .AddUIPart(part)

            .Text = part.PartTitle
            ' The part's first show, as the shell's OnShow call when it brings an open part forward.
            AddHandler .Shown, Sub() part.OnShow()
            If DialogMode Then
                ._dialogMode = True
                ' ShowDialog blocks until the window closes, so _retObject is already set when it
                ' returns; Show returns at once.
                .ShowDialog()
            Else
                .Show()
            End If

            .Cursor = Cursors.Arrow
        End With
    End Sub

    Private Sub AddUIPart(ByVal part As UCBase)
        Try
            If part Is Nothing Then Exit Sub
            part.WireUpTo(Me)
            part._floatMode = True
            ' Kept for FormClosing; if an error comes before this line, closing does nothing for
            ' the part.
            _part = part
            part.Dock = DockStyle.Fill
            PanelControl1.Controls.Add(part)

            ' Captions already used; when both lists contain Print, only the first Print gets a
            ' button, bound to that action's command.
            Dim shown As New HashSet(Of String)
            For Each a As DocumentAction In part.MyActions.Concat(part.MyContentContainerActions)
                ' An action without a caption ("-") shows only its image in a WindowsUI bar; here it shows its
                ' description (its name) too. An action that both lists name (Print) gets one button.
                Dim caption = If(String.IsNullOrEmpty(a.Caption), a.Description, a.Caption)
                If Not shown.Add(caption) Then Continue For
                Dim obj As New BarButtonItem(BarManager1, caption)
                obj.Glyph = a.Image

                ' CanExecute is asked at each click, so an action that becomes executable later (Save after
                ' Create) works too.
                AddHandler obj.ItemClick, Sub(sender As System.Object, e As ItemClickEventArgs)
                                              ' When CanExecute is false the click does nothing
                                              ' and gives no message.
                                              If a.Command.CanExecute(Nothing) Then a.Command.Execute(Nothing)
                                          End Sub
                Me.Bar1.AddItem(obj)
            Next
        Catch ex As Exception
            ' The window still opens with whatever buttons were added before the error.
            Me.Alert(ex.CreateVelvatixCmdArg())
        End Try

    End Sub

    Private Shared Function GetStartForm() As IContainerHost
        ' Returns Nothing when the key is absent; CType fails if the stored item is not an
        ' IContainerHost.
        Return CType(Csla.ApplicationContext.LocalContext.Item("theStartForm"), IContainerHost)
    End Function
    Public Sub Alert(ByVal Args As velvatixCmdArgs) Implements IContainerHost.Alert
        Dim h As IContainerHost = GetStartForm()
        ' With no start form registered, the alert is dropped without notice.
        If Not h Is Nothing Then h.Alert(Args)
    End Sub

    Public Sub Alert(ByVal msg As String, ByVal ParamArray params() As Object)
        Dim h As IContainerHost = GetStartForm()
        If Not h Is Nothing Then h.Alert(velvatixCmdArgs.NewTextAlert(msg, params))
    End Sub

    Public Function FindPart(ByVal CmdArgs As velvatixCmdArgs) As UCBase Implements IContainerHost.FindPart
        Dim h As IContainerHost = GetStartForm()
        If Not h Is Nothing Then
            Return h.FindPart(CmdArgs)
        Else
            ' This Alert is also passed to the start form, which is absent here, so the message is
            ' dropped as well.
            Me.Alert(velvatixCmdArgs.NewTextAlert("The startform is not initiated"))
            Return Nothing
        End If

    End Function

    Public Sub LaunchCmd(ByVal pActivator As Docking2010.Views.WindowsUI.BaseTile) Implements IContainerHost.LaunchCmd
        Dim h As IContainerHost = GetStartForm()
        If Not h Is Nothing Then h.LaunchCmd(pActivator)
    End Sub

    ''' <summary>"Close" closes this window; any other command goes to the start form.</summary>
    Sub LaunchCmd(ByVal CmdArgs As velvatixCmdArgs, Optional ByVal FormClosingHandler As FormClosingEventHandler = Nothing) Implements IContainerHost.LaunchCmd
        If CmdArgs Is Nothing Then Exit Sub
        ' Matched case-insensitively, so "close" also closes; FormClosingHandler is not used in
        ' this case.
        If String.Equals(CmdArgs.ShortCut, "Close", StringComparison.OrdinalIgnoreCase) Then
            Me.Close()
            Exit Sub
        End If
        Dim h As IContainerHost = GetStartForm()
        If Not h Is Nothing Then h.LaunchCmd(CmdArgs, FormClosingHandler)
    End Sub

    Sub PartClose(ByVal part As Docking2010.Views.WindowsUI.IContentContainer) Implements IContainerHost.PartClose
        ' Closes this window whichever container is passed.
        Me.Close()
    End Sub

    Private _part As UCBase

    ''' <summary>The part leaves (output arguments, layout and variables are kept); its object is what the window returns.</summary>
    Private Sub UCBaseHostingForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        If _part Is Nothing Then Exit Sub
        Try
            _part.OnNavigatedFrom(Nothing)
            _retObject = _part.ReturnObject()
        Catch ex As Exception
            ' Errors are logged but do not stop the close; _retObject then keeps its earlier value
            ' and the callback still runs.
            TextLogger.Log(ex)
        End Try
        If _callBackDelegate IsNot Nothing Then _callBackDelegate.Invoke()
    End Sub

    Private Sub BarButtonItem1_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles BarButtonItem1.ItemClick

    End Sub
End Class
