Imports System.IO
Imports velvatix
Imports velvatix.BO
Imports velvatix.BO.Apps
Imports velvatix.Helper
Imports velvatix.UI

Namespace Shell

    ''' <summary>The shell's part windows (a button per part action), the home tiles of pinned parts, the activity
    ''' trail, and the rules they rest on.</summary>
    <Collection("app001")>
    Public Class ShellPartTests
        Implements IDisposable

        ''' <summary>
        ''' A separate temp folder per test, removed in Dispose.
        ''' </summary>
        Private ReadOnly _folder As String = Path.Combine(Path.GetTempPath(), "shell_" & Guid.NewGuid().ToString("N"))
        ''' <summary>
        ''' Created only when a test calls OpenShell, so Dispose disposes it only if it exists.
        ''' </summary>
        Private _shell As StartForm

        Public Sub New()
            StoreSettings.DataFolder = Path.Combine(_folder, "data")
            FileRepository.UserDataFolder = Path.Combine(_folder, "user")
            ' The current user is set and the permission cache dropped, so permissions are read
            ' again for this user and this folder.
            Context.velvatixContext.CurrentUserCode = "ANNA"
            UsrMan.Permission.InvalidateCache()
        End Sub

        Private Sub OpenShell()
            _shell = New StartForm
            _shell.Show()
            Application.DoEvents()
        End Sub

        Private Shared Function ButtonsOf(pWindow As Form) As List(Of ToolStripItem)
            ' Expects the window to have exactly one ToolStrip; Single throws otherwise.
            Return pWindow.Controls.OfType(Of ToolStrip)().Single().Items.Cast(Of ToolStripItem)().ToList()
        End Function

        <Fact>
        Public Sub PartWindowHasAButtonPerAction_CloseClosesItAndRunsItsClosingHandler()
            OpenShell()
            Dim closed As Boolean
            ' The closing handler passed with the launch records that it ran.
            _shell.LaunchCmd(New velvatixCmdArgs("DDBL"), Sub(s, e) closed = True)
            Dim window = Application.OpenForms.OfType(Of UCBaseHostingForm)().Single()
            ' The designer's own button, then one per action of the gallery and of its content container.
            Dim part = window.Controls.OfType(Of Control)().SelectMany(Function(c) c.Controls.OfType(Of UCBase)()).Single()
            Dim buttons = ButtonsOf(window)
            ' One designer button plus one per gallery action and one per content-container
            ' action.
            Assert.Equal(1 + part.MyActions.Count + part.MyContentContainerActions.Count, buttons.Count)
            ' Close must both run the handler and close the hosting window, leaving none open.
            buttons.Single(Function(b) b.Text = "Close").PerformClick()
            Application.DoEvents()
            Assert.True(closed)
            Assert.Empty(Application.OpenForms.OfType(Of UCBaseHostingForm)())
        End Sub

        <Fact>
        Public Sub RefreshButtonRefreshesThePart()
            OpenShell()
            _shell.RunCommandText("DDBL")
            Dim window = Application.OpenForms.OfType(Of UCBaseHostingForm)().Single()
            Dim gallery = window.Controls.OfType(Of Control)().SelectMany(Function(c) c.Controls.OfType(Of UCBase)()).Single().Controls.OfType(Of UI.Controls.velvatixGallery)().Single()
            Dim before = gallery.GalleryControl1.Gallery.GetAllItems().Count
            ' A new page is saved for the current BE code, so Refresh should show exactly one more
            ' gallery item.
            Call New BO.Gadget.DDB With {.DdbPage = "P1", .Description = "Sales", ._DTB = Context.velvatixContext.CurrentBECode}.Save()
            ButtonsOf(window).First(Function(b) b.Text = "Refresh").PerformClick()
            Assert.Equal(before + 1, gallery.GalleryControl1.Gallery.GetAllItems().Count)
        End Sub

        <Fact>
        Public Sub ButtonOfAnActionThatBecomesExecutableLaterWorks_ItsAlertShowsInTheShell()
            ' The account is stored before the shell opens, so the command opens an existing
            ' record.
            Call New BO.LA.NA With {.AccntCode = "4000", .Descriptn = "Sales"}.Save()
            OpenShell()
            _shell.RunCommandText("velvatix.bo.LA.NA 4000")
            Dim buttons = ButtonsOf(Application.OpenForms.OfType(Of UCBaseHostingForm)().Single())
            ' A stored record opens for viewing: Save can not run yet; after Create it can.
            buttons.Single(Function(b) b.Text = "Create").PerformClick()
            buttons.Single(Function(b) b.Text = "Save").PerformClick()
            Application.DoEvents()
            ' The validation alert is expected in the shell's alert list, with its text in the
            ' second column.
            Assert.Contains(_shell.lvAlerts.Items.Cast(Of ListViewItem)(), Function(i) i.SubItems(1).Text.Contains("is required"))
        End Sub

        <Fact>
        Public Sub OpeningAPartWritesTheActivityTrail()
            OpenShell()
            _shell.RunCommandText("Language")
            ' Opening the part writes exactly one UTR row, holding the current user and the window
            ' title.
            Dim row = DataStore.Load("UTR").Rows.Cast(Of DataRow)().Single()
            Assert.Equal("ANNA", row("UserCode"))
            Assert.Equal(Application.OpenForms.OfType(Of UCBaseHostingForm)().Single().Text, row("Activity"))
        End Sub

        <Fact>
        Public Sub PinnedPartIsAHomeTileThatOpensIt()
            ADAT.PinShortCmd(New velvatixCmdArgs("Language"), False, String.Empty)
            OpenShell()
            ' The pinned entry's tile is found by its source ending in "ADATInfo". Launching it
            ' must open the language part.
            Dim tile = _shell.HomeTiles.Items.Single(Function(t) CType(t.Tag, UI.Apps.TileInfo).Source.EndsWith("ADATInfo"))
            _shell.LaunchCmd(tile)
            Assert.IsType(Of UI.Apps.LanguageUC)(Application.OpenForms.OfType(Of UCBaseHostingForm)().Single().Controls.OfType(Of Control)().SelectMany(Function(c) c.Controls.OfType(Of UCBase)()).Single())
        End Sub

        <Fact>
        Public Sub PinnedEntriesShowForEveryoneOrTheirOwnerAndGroupOnly()
            Dim usr As New DataTable("USR")
            usr.Columns.Add("UserCode") : usr.Columns.Add("DAG")
            usr.Rows.Add("ANNA", "FIN")
            DataStore.Save(usr)
            ' The current user belongs to group FIN. The entry pinned for FIN is expected to show,
            ' and the one pinned for HR is not.
            ADAT.PinShortCmd(New velvatixCmdArgs("Language"), True, "FIN")
            ADAT.PinShortCmd(New velvatixCmdArgs("Skin"), True, "HR")
            ADAT.PinShortCmd(New velvatixCmdArgs("Image"), False, String.Empty)
            ' An entry pinned by another user code is not expected among the current user's tiles.
            Context.velvatixContext.CurrentUserCode = "BOB"
            ADAT.PinShortCmd(New velvatixCmdArgs("VOCA"), False, String.Empty)
            Context.velvatixContext.CurrentUserCode = "ANNA"
            Dim shown = UI.Apps.TileInfo.GetApplication_TileInfos().Where(Function(t) TypeOf t.Tag Is ADATInfo).Select(Function(t) t.Command).ToList()
            ' Commands are cut at "?" so that only their names are compared: Language and Image.
            Assert.Equal({"Language", "Image"}, shown.Select(Function(c) c.Split("?"c)(0)).ToArray())
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            ' ToList copies the open forms first, because closing a form changes
            ' Application.OpenForms.
            For Each f In Application.OpenForms.Cast(Of Form).ToList()
                f.Close()
            Next
            _shell?.Dispose()
            ' The pinned-entry cache is dropped so one test's pins do not reach the next test.
            ADATInfoList.InvalidateCache()
            Try
                Directory.Delete(_folder, True)
            Catch ex As IOException
            End Try
        End Sub
    End Class
End Namespace
