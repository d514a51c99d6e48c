Imports System.IO
Imports velvatix
Imports velvatix.BO
Imports velvatix.Helper
Imports velvatix.UI

Namespace App001

    ''' <summary>The shell (start form): home tiles, typed commands, part windows, alerts.</summary>
    <Collection("app001")>
    Public Class ShellTests
        Implements IDisposable

        ''' <summary>
        ''' One temp folder per test holds both the data folder and the user data folder.
        ''' </summary>
        Private ReadOnly _folder As String = Path.Combine(Path.GetTempPath(), "app001_" & Guid.NewGuid().ToString("N"))
        Private ReadOnly _shell As StartForm

        Public Sub New()
            StoreSettings.DataFolder = Path.Combine(_folder, "data")
            FileRepository.UserDataFolder = Path.Combine(_folder, "user")
            ' The permission and vocabulary caches are static. Invalidating them makes this test
            ' read its own, still empty, data folder instead of what an earlier test loaded.
            UsrMan.Permission.InvalidateCache()
            PS.VOCAs.InvalidateCache()
            _shell = New StartForm
            _shell.Show()
            ' DoEvents lets the shell finish its startup work before the assertions run.
            Application.DoEvents()
        End Sub

        Private Shared Function PartWindows() As List(Of UCBaseHostingForm)
            ' This returns every open part window, including any left over from other tests, which
            ' is why Dispose closes all open forms.
            Return Application.OpenForms.OfType(Of UCBaseHostingForm).ToList()
        End Function

        ''' <summary>
        ''' The walk is depth-first over all descendants. It keeps the first UCBase it meets and
        ''' ignores later ones, though it still visits the whole tree.
        ''' </summary>
        Private Shared Function PartOf(pWindow As Form) As UCBase
            Dim found As UCBase = Nothing
            Dim walk As Action(Of Control) = Sub(c)
                                                 For Each child As Control In c.Controls
                                                     If found Is Nothing AndAlso TypeOf child Is UCBase Then found = child
                                                     walk(child)
                                                 Next
                                             End Sub
            walk(pWindow)
            Return found
        End Function

        Private Function AlertTexts() As List(Of String)
            ' Column 1 of each alert row is its text.
            Return _shell.lvAlerts.Items.Cast(Of ListViewItem).Select(Function(i) i.SubItems(1).Text).ToList()
        End Function

        <Fact>
        Public Sub Shell_IsTheStartFormAndShowsPermittedTilesOnly()
            ' The shell registers itself in Csla's local context under "theStartForm".
            Assert.Same(_shell, Csla.ApplicationContext.LocalContext("theStartForm"))
            Assert.Equal("HomeTiles", _shell.HomeTiles.Name)
            ' The Language tile is expected to be visible from the start.
            Assert.True(_shell.HomeTiles.Items.Single(Function(t) t.Name = "SYS:Language").Visible)
            ' No serial file ships, so licensed modules stay hidden.
            Assert.False(_shell.HomeTiles.Items.Single(Function(t) t.Name = "Module:LA").Visible)
            ' The vocabulary is seeded at the first start: the user's texts of each language are written.
            Assert.True(File.Exists(SatResourceProxy.VocabularyFileName("RU")))
        End Sub

        <Fact>
        Public Sub TypedShortcutOpensThePartInAFloatingWindowOnce()
            _shell.RunCommandText("LanguageUC")
            ' The second run of the same command must not open a second window, and Single below
            ' fails if it does.
            _shell.RunCommandText("LanguageUC")
            Dim part = PartOf(PartWindows().Single())
            Assert.IsType(Of Apps.LanguageUC)(part)
            ' _floatMode marks a part that is hosted in its own window.
            Assert.True(part._floatMode)
        End Sub

        <Fact>
        Public Sub TileWithALinkCommandOpensItsPart()
            ' The Dashboards tile's command is the link "phoebus://DDBL?v45=1".
            _shell.LaunchCmd(_shell.HomeTiles.Items.Single(Function(t) t.Name = "SYS:Dashboards"))
            Assert.IsType(Of Dashboard.DashboardGalleryUC)(PartOf(PartWindows().Single()))
        End Sub

        <Fact>
        Public Sub UnknownCommandOpensTheErrorPart()
            _shell.RunCommandText("NoSuchCommand")
            ' An unknown command must open the error part instead of throwing.
            Assert.IsType(Of ErrorUC)(PartOf(PartWindows().Single()))
        End Sub

        <Fact>
        Public Sub RefusedPartIsNotOpenedButAlerted()
            ' Written by hand, as the README tells: plain rows, no schema.
            IO.Directory.CreateDirectory(StoreSettings.DataFolder)
            ' The wildcard user and key with Granted N refuse every function for every user.
            IO.File.WriteAllText(IO.Path.Combine(StoreSettings.DataFolder, "USRPERM.xml"),
                "<USRPERMs><USRPERM><UserCode>*</UserCode><SecurityKey>*</SecurityKey><Granted>N</Granted></USRPERM></USRPERMs>")
            ' The rule file is written after the shell has started, so the cache must be dropped
            ' before the command is checked.
            UsrMan.Permission.InvalidateCache()
            _shell.RunCommandText("ImageViewUC")
            Assert.Empty(PartWindows())
            ' The refusal shows up as an alert of the form "Function : … is not accessible."
            ' instead of a window.
            Assert.Contains(AlertTexts(), Function(a) a.StartsWith("Function : ") AndAlso a.EndsWith(" is not accessible."))
        End Sub

        <Fact>
        Public Sub TileRefusedByAPermissionRuleIsHidden()
            IO.Directory.CreateDirectory(StoreSettings.DataFolder)
            ' This rule refuses only the Dashboards key. The Forms tile staying visible shows that
            ' the rule applies per key.
            IO.File.WriteAllText(IO.Path.Combine(StoreSettings.DataFolder, "USRPERM.xml"),
                "<USRPERMs><USRPERM><UserCode>*</UserCode><SecurityKey>velvatix.BO.Gadget.DDB</SecurityKey><Granted>N</Granted></USRPERM></USRPERMs>")
            UsrMan.Permission.InvalidateCache()
            ' The tiles were secured when the shell started, so ApplySecurity is run again after
            ' the rule file and cache reset.
            Apps.APPS_Model.ApplySecurity(_shell.HomeTiles)
            Assert.False(_shell.HomeTiles.Items.Single(Function(t) t.Name = "SYS:Dashboards").Visible)
            Assert.True(_shell.HomeTiles.Items.Single(Function(t) t.Name = "SYS:Forms").Visible)
        End Sub

        <Fact>
        Public Sub CloseClosesThePartWindowAndRunsItsClosingHandler()
            Dim closed As Boolean
            ' The second argument is a handler that must run when the part's window closes.
            _shell.LaunchCmd(New velvatixCmdArgs("LanguageUC"), Sub(s, e) closed = True)
            ' The "Close" command takes the part's name as its argument.
            _shell.LaunchCmd(New velvatixCmdArgs("Close", "LanguageUC"))
            ' DoEvents lets the close take effect before checking the handler and the window list.
            Application.DoEvents()
            Assert.True(closed)
            Assert.Empty(PartWindows())
        End Sub

        <Fact>
        Public Sub LinkAlertShowsAndLaunchesItsCommandWhenClicked()
            _shell.Alert(velvatixCmdArgs.LinkToData("phoebus://LanguageUC?v45=1", "Languages", "Pick a language"))
            _shell.Alert(velvatixCmdArgs.NewTextAlert("Saved {0}", 3))
            ' The newest alert comes first: the text alert, added second, sits at index 0, with
            ' {0} filled in as 3.
            Assert.Equal({"Saved 3", "Pick a language"}, AlertTexts())
            ' Item 1 is the link alert, and its Tag holds the command arguments that OpenAlert
            ' launches.
            _shell.OpenAlert(CType(_shell.lvAlerts.Items(1).Tag, velvatixCmdArgs))
            Assert.IsType(Of Apps.LanguageUC)(PartOf(PartWindows().Single()))
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            ' ToList copies the open forms first, because closing a form changes
            ' Application.OpenForms while the loop runs.
            For Each f In Application.OpenForms.Cast(Of Form).ToList()
                f.Close()
            Next
            Try
                Directory.Delete(_folder, True)
            Catch ex As IOException
            End Try
        End Sub
    End Class
End Namespace
