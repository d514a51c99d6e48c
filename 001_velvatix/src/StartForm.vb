Imports DevExpress.XtraBars.Docking2010.Views.WindowsUI
Imports velvatix.Helper
Imports velvatix.UI
Imports velvatix.UI.Apps

''' <summary>
''' The shell of the program: shows the home tiles, takes typed commands (the command box and the
''' command line) and opens each part in its own UCBaseHostingForm window. It is the host every
''' part reaches through "theStartForm": commands, alerts, part lookups and closing go through it.
''' </summary>
Public Class StartForm
    Implements IContainerHost

    ''' <summary>The program's command line (set by My.Application): each command runs as if typed once the shell shows.</summary>
    Friend CommandLine As IEnumerable(Of String) = New String() {}

    Public Sub New()
        InitializeComponent()
        ' Stored before any part opens: hosting windows forward alerts and part lookups to it.
        Csla.ApplicationContext.LocalContext("theStartForm") = Me
    End Sub

#Region "Form"
    Private Sub StartForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Icon = SatResourceProxy.ResIco("Phoebus")
        ' The vocabulary, seeded at first start, writes the user's texts of each language (alerts, captions).
        velvatix.BO.PS.VOCAs.GetVOCAs()
        LoadHomeTiles()
    End Sub

    Private Sub StartForm_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        For Each cmd As String In CommandLine
            RunCommandText(cmd)
        Next
        txtCommand.Focus()
    End Sub

    ''' <summary>One tile per application tile info; tiles of unlicensed modules or refused keys are hidden.</summary>
    Private Sub LoadHomeTiles()
        Try
            HomeTiles.Items.Clear()
            Dim infos As List(Of TileInfo) = TileInfo.GetApplication_TileInfos()
            For Each ti As TileInfo In infos
                Dim _tile As New Tile With {.Name = ti.Id, .Group = ti.TileGroup, .Tag = ti}
                ti.UpdateElements(_tile)
                If Not _tile.Elements.Any(Function(x) Not String.IsNullOrEmpty(x.Text)) Then _tile.Elements.Insert(0, New DevExpress.XtraEditors.TileItemElement With {.Text = ti.GetText})
                HomeTiles.Items.Add(_tile)
            Next
            APPS_Model.ApplySecurity(HomeTiles)
        Catch ex As Exception
            Alert(ex.CreateVelvatixCmdArg)
        End Try
        WindowsUIView1.ActivateContainer(HomeTiles)
    End Sub

    Private Sub WindowsUIView1_TileClick(sender As Object, e As TileClickEventArgs) Handles WindowsUIView1.TileClick
        e.Handled = True
        LaunchCmd(e.Tile)
    End Sub

    Private Sub btnRun_Click(sender As Object, e As EventArgs) Handles btnRun.Click
        RunCommandText(txtCommand.Text)
        txtCommand.SelectAll()
    End Sub

    ''' <summary>
    ''' A typed command: a link ("phoebus://DDBL?v45=1", "EMPQ?id=1"), a shortcut ("Language") or a
    ''' shortcut and its default parameter separated by a space ("Close EMPQ").
    ''' </summary>
    Friend Sub RunCommandText(pText As String)
        If String.IsNullOrWhiteSpace(pText) Then Exit Sub
        Dim _text As String = pText.Trim
        If _text.Contains("://") Then
            LaunchCmd(velvatixCmdArgs.NewArgsFromURLLink(_text))
        ElseIf Not _text.Contains("?") AndAlso _text.Contains(" ") Then
            Dim _parts() As String = _text.Split(New Char() {" "c}, 2)
            LaunchCmd(New velvatixCmdArgs(_parts(0), _parts(1).Trim))
        Else
            LaunchCmd(New velvatixCmdArgs(_text))
        End If
    End Sub
#End Region

#Region "IContainerHost"
    Public Sub LaunchCmd(pActivator As BaseTile) Implements IContainerHost.LaunchCmd
        Dim ti As TileInfo = TryCast(pActivator?.Tag, TileInfo)
        If ti IsNot Nothing Then LaunchCmd(ti.MyArgs)
    End Sub

    ''' <summary>
    ''' Runs a command: "Close" closes the named part's window; the program's own forms open by
    ''' their name; anything else becomes a part (an open equal part is brought forward instead).
    ''' A part the user may not use is refused with an alert.
    ''' </summary>
    Public Sub LaunchCmd(CmdArgs As velvatixCmdArgs, Optional FormClosingHandler As FormClosingEventHandler = Nothing) Implements IContainerHost.LaunchCmd
        If CmdArgs Is Nothing OrElse String.IsNullOrEmpty(CmdArgs.ShortCut) Then Exit Sub
        Try
            Select Case CmdArgs.ShortCut
                Case "Close", "Exit"
                    ClosePart(CmdArgs.GetDefaultParameter)
                Case "lang"
                    ' The language texts show in (sent by LanguageUC); the home tiles take the new texts.
                    SatResourceProxy.CurrentLanguage = CmdArgs.GetDefaultParameter
                    LoadHomeTiles()
                Case "DocExplorer", "NewAuditFile"
                    ShowOwnForm(CmdArgs, FormClosingHandler)
                Case Else
                    ' The part made here only decides (open already, permitted); UCBaseHostingForm.LaunchDialog makes
                    ' the one that shows, in a window with a button per part action.
                    Dim part As UCBase = UCPartFactory.GetPart(CmdArgs)
                    If part Is Nothing Then Exit Sub
                    Dim openPart As UCBase = FindOpenPart(part)
                    Dim _permitted As Boolean = openPart IsNot Nothing OrElse part.isPermited
                    Dim _title As String = part.PartTitle
                    part.Dispose()
                    If openPart IsNot Nothing Then
                        openPart.FindForm()?.Activate()
                        openPart.OnShow()
                    ElseIf Not _permitted Then
                        Alert(velvatixCmdArgs.NewTextAlert(SatResourceProxy.ResStr("Function : {0} is not accessible."), _title))
                    Else
                        BO.PS.UTR.WriteActivityEvent(Context.velvatixContext.CurrentUserCode(), _title, "", "")
                        UCBaseHostingForm.LaunchDialog(CmdArgs, FormClosingHandler)
                    End If
            End Select
        Catch ex As Exception
            Alert(ex.CreateVelvatixCmdArg)
        End Try
    End Sub

    ''' <summary>The parts open in their own windows (UCBaseHostingForm), in the order they opened.</summary>
    Private Shared Function OpenParts() As List(Of UCBase)
        Return (From w In Application.OpenForms.OfType(Of UCBaseHostingForm)()
                From c In w.Controls.OfType(Of Control)()
                From p In c.Controls.OfType(Of UCBase)()
                Where Not p.IsDisposed Select p).ToList()
    End Function

    ''' <summary>The program's own forms: DocExplorer opens beside the shell, NewAuditFile as a dialog.</summary>
    Private Sub ShowOwnForm(CmdArgs As velvatixCmdArgs, FormClosingHandler As FormClosingEventHandler)
        Dim frm As Form = If(CmdArgs.ShortCut = "DocExplorer", CType(New DocExplorer, Form), New NewAuditFileDialog)
        If FormClosingHandler IsNot Nothing Then AddHandler frm.FormClosing, FormClosingHandler
        If CmdArgs.ShortCut = "DocExplorer" Then
            frm.Show()
        Else
            Using frm
                frm.ShowDialog(Me)
            End Using
        End If
    End Sub

    ''' <summary>An open part equal to pPart (same type and id); an error panel is never reused.</summary>
    Private Function FindOpenPart(pPart As UCBase) As UCBase
        If pPart Is Nothing OrElse TypeOf pPart Is ErrorUC Then Return Nothing
        Return OpenParts().FirstOrDefault(Function(p) p IsNot pPart AndAlso p.Equals(pPart))
    End Function

    Public Function FindPart(CmdArgs As velvatixCmdArgs) As UCBase Implements IContainerHost.FindPart
        Dim part As UCBase = UCPartFactory.GetPart(CmdArgs)
        Dim openPart As UCBase = FindOpenPart(part)
        part?.Dispose()
        Return openPart
    End Function

    ''' <summary>
    ''' Closes the window of the part named pName (its window, part name, title or shortcut type);
    ''' without a name the last opened part. The window's FormClosing handlers run.
    ''' </summary>
    Private Sub ClosePart(pName As String)
        Dim _open As List(Of UCBase) = OpenParts()
        Dim part As UCBase = If(String.IsNullOrEmpty(pName), _open.LastOrDefault,
            _open.LastOrDefault(Function(p) pName.Equals(p.Name, StringComparison.OrdinalIgnoreCase) OrElse
                                             pName.Equals(p.PartTitle, StringComparison.OrdinalIgnoreCase) OrElse
                                             pName.Equals(p.FindForm()?.Name, StringComparison.OrdinalIgnoreCase) OrElse
                                             pName.Equals(p.GetType.Name, StringComparison.OrdinalIgnoreCase)))
        If part IsNot Nothing Then part.FindForm()?.Close()
    End Sub

    Public Sub PartClose(part As IContentContainer) Implements IContainerHost.PartClose
        If part IsNot Nothing Then ClosePart(part.Name)
    End Sub

    ''' <summary>Shows an alert in the list: text, file (opens the file), error (shows it) or link (runs its command).</summary>
    Public Sub Alert(Args As velvatixCmdArgs) Implements IContainerHost.Alert
        If Args Is Nothing Then Exit Sub
        If InvokeRequired Then
            BeginInvoke(New Action(Of velvatixCmdArgs)(AddressOf Alert), Args)
            Exit Sub
        End If
        Dim _text As String = If(String.IsNullOrEmpty(Args._AlertText), Args.ToUrlCommandString(False), Args._AlertText)
        ' A row shows one line: the lines of a longer text are joined there; the tooltip keeps them.
        Dim item As New ListViewItem(New String() {Args.Caption, String.Join(" ", _text.Split(New Char() {ChrW(13), ChrW(10)}, StringSplitOptions.RemoveEmptyEntries))}) With {.Tag = Args, .ToolTipText = _text}
        If IsLinkAlert(Args) OrElse Args.ShortCut = velvatixCmdArgs.FileAlertCmd Then
            item.ForeColor = Color.Blue
        ElseIf Args.ShortCut = velvatixCmdArgs.ErrorAlertCmd Then
            item.ForeColor = Color.Red
        End If
        lvAlerts.Items.Insert(0, item)
    End Sub

    Private Shared Function IsLinkAlert(Args As velvatixCmdArgs) As Boolean
        Return Not {velvatixCmdArgs.TextAlertCmd, velvatixCmdArgs.FileAlertCmd, velvatixCmdArgs.DataAlertCmd, velvatixCmdArgs.ErrorAlertCmd}.Contains(Args.ShortCut)
    End Function

    Private Sub lvAlerts_ItemActivate(sender As Object, e As EventArgs) Handles lvAlerts.ItemActivate
        If lvAlerts.SelectedItems.Count > 0 Then OpenAlert(TryCast(lvAlerts.SelectedItems(0).Tag, velvatixCmdArgs))
    End Sub

    Friend Sub OpenAlert(Args As velvatixCmdArgs)
        If Args Is Nothing Then Exit Sub
        Try
            Select Case Args.ShortCut
                Case velvatixCmdArgs.FileAlertCmd
                    If IO.File.Exists(Args.ID) Then Process.Start(Args.ID)
                Case velvatixCmdArgs.ErrorAlertCmd
                    If TypeOf Args.BO Is Exception Then UI.MsgBox.ShowError(CType(Args.BO, Exception)) Else UI.MsgBox.ShowError(Args._AlertText)
                Case velvatixCmdArgs.TextAlertCmd, velvatixCmdArgs.DataAlertCmd
                Case Else
                    LaunchCmd(velvatixCmdArgs.NewArgsFromURLLink(Args.ToUrlCommandString(True)))
            End Select
        Catch ex As Exception
            Alert(ex.CreateVelvatixCmdArg)
        End Try
    End Sub
#End Region

End Class
