' A form that lists the files with the given extensions in a chosen folder as a tree and passes
' the checked entries to an outbox dialog. Picking a folder in the dialog and restoring the saved
' folder both go through CurrentFolder, whose setter rebuilds the tree. On load the tree's key
' fields are set, then the saved folder, layout, custom editors and node state are restored from a
' file repository. On closing, the same keys are written back.
Imports DevExpress.XtraBars
Imports DevExpress.XtraBars.Ribbon
Imports DevExpress.XtraTreeList
Imports velvatix.Helper
Imports velvatix.UI
Imports velvatix.UI.Extensions

Public Class DocExplorer

#Region "Properties"
    Private _currentfolder As String = String.Empty

    Private Property CurrentFolder As String
        Get
            Return _currentfolder
        End Get
        Set
            Value = StrUtilities.Nz(Value, String.Empty)
            ' Comparing with the backing field means choosing the same folder again does not
            ' rebuild the tree.
            If Not Value.Equals(_currentfolder) Then
                _currentfolder = Value
                UpdateTreeList()
            End If
        End Set
    End Property

#End Region

    Private Sub NewDocFromFolder_ItemClick(sender As Object, e As ItemClickEventArgs) Handles NewDocFromFolder.ItemClick, BarButtonImportFiles.ItemClick
        Dim fb As New System.Windows.Forms.FolderBrowserDialog
        ' The dialog opens at the last folder, so browsing continues from where the user was.
        fb.SelectedPath = _currentfolder

        If fb.ShowDialog() = DialogResult.OK Then
            Me.CurrentFolder = fb.SelectedPath
        End If
    End Sub

    Private Sub UpdateTreeList()
        ' An empty or missing folder leaves the current data source as it is.
        If Not String.IsNullOrEmpty(_currentfolder) AndAlso My.Computer.FileSystem.DirectoryExists(_currentfolder) Then
            Dim DocList As New List(Of DocEntry)
            ' The list is filled in place. The extension filter is one comma-separated string.
            DocEntry.Folder2DocEntries(_currentfolder, DocList, "doc,docx,xls,xlsx,pptx")
            Me.TreeList1.DataSource = DocList
            Me.TreeList1.Update()
        End If
    End Sub

#Region "Form actions"
    ''' <summary>
    ''' These keys must match those read in DocExplorer_FormRestore. The empty Catch means a failure
    ''' skips any saves after it without telling the user.
    ''' </summary>
    Private Sub DocExplorer_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Try
            Dim fr As New FileRepository(FileRepositorySubFolder.Taxonomi)
            fr.SaveToRepository("DocExplorer", TreeList1.SaveLayoutToString, False)
            Dim stat = TreeListViewState.SaveTreeStateToString(TreeList1)
            fr.SaveToRepository("DocExplorer_Stat", stat, False)

            fr.SaveToRepository("_currentfolder", _currentfolder, False)
            fr.SaveToRepository("DocExplorer_CustomEditors", TreeList1.SaveCustomEditorsToString, False)
        Catch ex As Exception
        End Try

    End Sub
    Private Sub DocExplorer_FormRestore()
        Try
            Dim fr As New FileRepository(FileRepositorySubFolder.Taxonomi)
            ' The folder is restored first, so data is bound before the layout and editors are
            ' applied. Node state is loaded last, when the nodes exist.
            Me.CurrentFolder = fr.LoadFromRepository("_currentfolder", False) ' Setting the current folder '

            Dim StringLayout As String = fr.LoadFromRepository("DocExplorer", False)
            Me.TreeList1.LoadFromString(StringLayout)
            Dim CESerialized As String = fr.LoadFromRepository("DocExplorer_CustomEditors", False)
            TreeList1.RestoreCustomEditorsFromString(CESerialized)

            Dim stat As String = fr.LoadFromRepository("DocExplorer_Stat", False)
            TreeListViewState.LoadTreeStateFromString(TreeList1, stat)

        Catch ex As Exception
        End Try
    End Sub

#End Region


    Private Sub DocExplorer_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' These are set before the restore so the flat DocEntry list, bound there, is shown as a
        ' parent/child hierarchy.
        TreeList1.ParentFieldName = "ParentRowId"
        TreeList1.KeyFieldName = "RowId"
        Me.Icon = SatResourceProxy.ResIco("Phoebus")
        ' Restore last saved state
        Me.DocExplorer_FormRestore()
    End Sub

    Private Sub ButtonItemItemCheckBoxes_CheckedChanged(sender As Object, e As ItemClickEventArgs) Handles ButtonItemItemCheckBoxes.CheckedChanged
        ' "Item check boxes" shows the tree's check boxes; the checked entries go to the outbox.
        TreeList1.OptionsView.ShowCheckBoxes = ButtonItemItemCheckBoxes.Checked
    End Sub

    Private Sub TreeList1_PopupMenuShowing(sender As Object, e As DevExpress.XtraTreeList.PopupMenuShowingEventArgs) Handles TreeList1.PopupMenuShowing
        TreeListExtentions.TreeList_PopupMenuShowing(sender, e)
    End Sub

    Private Sub ButtonItemDocumentsServer_ItemClick(sender As Object, e As ItemClickEventArgs) Handles ButtonItemDocumentsServer.ItemClick
        SendToOutBox()
    End Sub
    Private Sub ButtonItemMail_ItemClick(sender As Object, e As ItemClickEventArgs) Handles ButtonItemMail.ItemClick
        SendToOutBox()
    End Sub
    Private Sub ButtonItemSync_ItemClick(sender As Object, e As ItemClickEventArgs) Handles ButtonItemSync.ItemClick
        SendToOutBox()
    End Sub
    Private Sub SendToOutBox()
        ' Batches repaints while each checked entry is changed by SetToCarbon.
        TreeList1.BeginUpdate()
        Dim coll As New List(Of DocEntry)
        For Each nodo As DevExpress.XtraTreeList.Nodes.TreeListNode In TreeList1.GetAllCheckedNodes
            Dim doc As DocEntry = TreeList1.GetDataRecordByNode(nodo)
            If doc IsNot Nothing Then
                ' The clone is taken before SetToCarbon, so the outbox gets the entry as it was
                ' before that call.
                coll.Add(doc.CloneObject)
                doc.SetToCarbon()
            End If
        Next
        TreeList1.EndUpdate()
        ' The dialog opens even when no node is checked. Using disposes it after it closes.
        Using F As New OutBoxForm(coll)
            F.ShowDialog()
        End Using
    End Sub
End Class
