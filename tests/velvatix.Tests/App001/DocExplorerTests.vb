' These tests wait for DocExplorer and NewAuditFileDialog to be in 001's build (they need the stand-ins
' DevExpress.XtraBars.BarCheckItem/BarSubItem/RibbonGalleryBarItem and XtraEditors.ListBoxControl):
' then define nothing, just remove the #If and #End If lines.
Imports System.IO
Imports DevExpress.XtraBars
Imports DevExpress.XtraBars.Ribbon
Imports velvatix
Imports velvatix.Helper

Namespace App001

    ''' <summary>DocExplorer (folder tree, restore/save, outbox) and NewAuditFileDialog, also opened from the shell.</summary>
    <Collection("app001")>
    Public Class DocExplorerTests
        Implements IDisposable

        ''' <summary>
        ''' The parent temp folder of this tree also holds the user data folder set in the
        ''' constructor, so DeleteFolder removes both.
        ''' </summary>
        Private ReadOnly _root As String = App001Env.MakeDocFolder()

        Public Sub New()
            ' UserDataFolder is a shared setting, reset per test so that repository files land in
            ' this test's own temp folder.
            FileRepository.UserDataFolder = Path.Combine(Path.GetDirectoryName(_root), "user")
        End Sub

        Private Function OpenExplorerOn(pFolder As String) As DocExplorer
            ' Saving "_currentfolder" first makes the explorer open on that folder, as if it had
            ' been used last.
            Call New FileRepository(FileRepositorySubFolder.Taxonomi).SaveToRepository("_currentfolder", pFolder, False)
            Dim frm As New DocExplorer
            frm.Show()
            ' DoEvents lets the form process its pending load messages before the test reads the
            ' tree.
            Application.DoEvents()
            Return frm
        End Function

        <Fact>
        Public Sub RestoresTheLastFolderAsATreeAndSavesItsStateOnClosing()
            Dim frm = OpenExplorerOn(_root)
            Dim docs = frm.TreeList1.DataSource
            ' The tree shows five of the six entries in the test folder.
            Assert.Equal(5, frm.TreeList1.AllNodesCount)
            ' The same folder again does not reload the tree.
            GetType(DocExplorer).GetProperty("CurrentFolder", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).SetValue(frm, _root)
            Assert.Same(docs, frm.TreeList1.DataSource)
            frm.Close()
            Dim fr As New FileRepository(FileRepositorySubFolder.Taxonomi)
            ' Closing must have written the current folder and a layout containing "RowId" to the
            ' Taxonomi repository.
            Assert.Equal(_root, fr.LoadFromRepository("_currentfolder", False))
            Assert.Contains("RowId", fr.LoadFromRepository("DocExplorer", False))
        End Sub

        <Fact>
        Public Sub RenamingAnEntryAboveTheLastRowWithEnter_StoresTheNameAndMovesDown()
            Dim frm = OpenExplorerOn(_root)
            frm.TreeList1.ExpandAll()
            Dim grid = frm.TreeList1.Controls.OfType(Of DataGridView)().Single()
            Dim col = grid.Columns.Cast(Of DataGridViewColumn)().Single(Function(c) c.Tag Is frm.colDocumentName)
            ' With folders first, row 1 after ExpandAll is sub, right below the root audit.
            grid.CurrentCell = grid.Rows(1).Cells(col.Index)
            grid.BeginEdit(False)
            ' Appending "2" turns the existing name sub into sub2.
            grid.EditingControl.Text &= "2"
            ' ProcessDialogKey is protected, so reflection calls it to deliver Enter the way the
            ' grid receives it. This commits the edit and moves down one row.
            grid.GetType().GetMethod("ProcessDialogKey", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(grid, {Keys.Enter})
            Dim docs = CType(frm.TreeList1.DataSource, List(Of DocEntry))
            Assert.Equal("sub2", docs.Single(Function(d) d.RowId = Path.Combine(_root, "sub")).DocumentName)
            Assert.Equal("sub2", grid.Rows(1).Cells(col.Index).Value)
            ' Enter moved the current cell from row 1 to row 2.
            Assert.Equal(2, grid.CurrentCell.RowIndex)
            frm.Close()
        End Sub

        <Fact>
        Public Sub OutboxGetsTheCheckedEntriesAndCheckedFilesBecomeCarbon()
            Dim frm = OpenExplorerOn(_root)
            Dim ribbon = frm.Controls.OfType(Of RibbonControl).Single()
            ' "Item check boxes" of the View page shows the tree's check boxes.
            ribbon.PerformClick(ribbon.Pages.Cast(Of RibbonPage).SelectMany(Function(p) p.Groups.Cast(Of RibbonPageGroup)).SelectMany(Function(g) g.ItemLinks.Cast(Of BarItemLink)).Single(Function(l) l.Item.Name = "ButtonItemItemCheckBoxes"))
            Assert.True(frm.TreeList1.OptionsView.ShowCheckBoxes)
            ' Node keys are full paths, the same values the rename test finds in RowId.
            frm.TreeList1.FindNodeByKeyID(Path.Combine(_root, "sub", "plan.xls")).Checked = True
            frm.TreeList1.FindNodeByKeyID(Path.Combine(_root, "sub")).Checked = True
            Dim sent As List(Of String) = Nothing
            ' The outbox is shown during the ribbon click below, so the handler must be registered
            ' first. It records the listed names, then presses SimpleButton3 (Send) to close the
            ' box.
            FormsHost.WhenShown(Of OutBoxForm)(Sub(box)
                                                   sent = CType(box.TreeList1.DataSource, List(Of DocEntry)).Select(Function(d) d.DocumentName).ToList()
                                                   box.SimpleButton3.PerformClick()
                                               End Sub)
            ribbon.PerformClick(New BarItemLink(ribbon.Items.OfType(Of BarItem).Single(Function(i) i.Name = "ButtonItemDocumentsServer")))
            ' Both checked entries reach the outbox: the file plan and the folder sub.
            Assert.Equal({"plan", "sub"}, sent.OrderBy(Function(n) n).ToArray())
            Dim docs = CType(frm.TreeList1.DataSource, List(Of DocEntry))
            ' Only the checked file turns Carbon, while the unchecked memo stays Master.
            Assert.Equal("Carbon", docs.Single(Function(d) d.DocumentName = "plan").Status)
            Assert.Equal("Master", docs.Single(Function(d) d.DocumentName = "memo").Status)
            frm.Close()
        End Sub

        <Fact>
        Public Sub NewAuditFile_EqualPasswordsCloseWithOkOtherwiseAnErrorAndItStaysOpen_CancelClosesWithCancel()
            Using dlg As New NewAuditFileDialog
                dlg.Show()
                dlg.PasswordTextBox1.Text = "a1" : dlg.PasswordTextBox2.Text = "b2"
                Dim errorShown As Boolean
                FormsHost.WhenShown(Of Form)(Sub(box)
                                                 errorShown = True
                                                 box.Close()
                                             End Sub, Function(f) f IsNot dlg AndAlso f.GetType.Name = "MessageBoxForm")
                dlg.btnOK.PerformClick()
                Assert.True(errorShown)
                ' DialogResult stays None after mismatched passwords, which leaves the dialog
                ' open.
                Assert.Equal(DialogResult.None, dlg.DialogResult)
                dlg.PasswordTextBox2.Text = "a1"
                dlg.btnOK.PerformClick()
                Assert.Equal(DialogResult.OK, dlg.DialogResult)
                dlg.SimpleButton2.PerformClick()
                Assert.Equal(DialogResult.Cancel, dlg.DialogResult)
                ' Because SimpleButton2 is the form's CancelButton, Esc also cancels.
                Assert.Same(dlg.SimpleButton2, dlg.CancelButton)
            End Using
        End Sub

        <Fact>
        Public Sub NewAuditFile_DesignedLayoutFitsTheAutoscaledWindow()
            Using dlg As New NewAuditFileDialog
                dlg.Show()
                ' DoEvents lets autoscaling and layout finish before the button bounds are read.
                Application.DoEvents()
                For Each _button In {dlg.btnOK, dlg.SimpleButton2}
                    ' Each button must lie wholly inside the layout control's client area. The
                    ' bounds are used as the failure message.
                    Assert.True(dlg.DataLayoutControl1.ClientRectangle.Contains(_button.Bounds), _button.Bounds.ToString())
                Next
            End Using
        End Sub

        <Fact>
        Public Sub ShellOpensDocExplorerAndNewAuditFileByTypedCommand()
            Using shell As New StartForm
                shell.Show()
                shell.RunCommandText("DocExplorer")
                ' The command opens the explorer before RunCommandText returns. Single fails if
                ' none or two are open.
                Dim frm = Application.OpenForms.OfType(Of DocExplorer).Single()
                Dim seen As Boolean
                FormsHost.WhenShown(Of NewAuditFileDialog)(Sub(d)
                                                               seen = True
                                                               d.Close()
                                                           End Sub)
                shell.RunCommandText("NewAuditFile")
                Assert.True(seen)
                frm.Close()
            End Using
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            App001Env.DeleteFolder(_root)
        End Sub
    End Class
End Namespace
