Imports DevExpress.XtraBars
Imports velvatix.UI
Imports velvatix.UI.Extensions

Public Class OutBoxForm
    Private _outboxList As List(Of DocEntry)

    Public Sub New(thelist As List(Of DocEntry))
        ' This call is required by the designer.
        InitializeComponent()
        _outboxList = thelist
    End Sub
    Private Sub OutBoxForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Icon = Helper.SatResourceProxy.ResIco("Outbox")
        ' The tree hierarchy comes from the RowId and ParentRowId fields set in the designer; this
        ' replaces the designer's binding source with the caller's list.
        Me.TreeList1.DataSource = _outboxList
        ' Restored after binding, so the saved open state is applied to nodes that already exist.
        DocExplorer_FormRestore()
    End Sub
    ''' <summary>
    ''' Restores the form state (layout, custom editors and open state of the tree)
    ''' </summary>
    Private Sub DocExplorer_FormRestore()
        Try
            Dim docRepos As New Helper.FileRepository(Helper.FileRepositorySubFolder.SettingsDir)
            'First the layout of the grid
            Dim layoutOut As String = docRepos.LoadFromRepository("Outbox", False)
            TreeList1.LoadFromString(layoutOut)

            'Then the custom editors
            Dim editOut As String = docRepos.LoadFromRepository("DocExplorer_CustomEditors", False)
            TreeList1.RestoreCustomEditorsFromString(editOut)

            'then the openstate
            Dim gridStateOut As String = docRepos.LoadFromRepository("Outbox_Stat", False)
            TreeListViewState.LoadTreeStateFromString(TreeList1, gridStateOut)

        Catch ex As Exception
            'Will use a default layout then
        End Try
    End Sub
    ''' <summary>
    ''' Keys must match those read in DocExplorer_FormRestore. Errors are swallowed, so a failed
    ''' save never stops the form from closing.
    ''' </summary>
    Private Sub DocExplorer_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Try
            Dim docRepos As New Helper.FileRepository(Helper.FileRepositorySubFolder.SettingsDir)
            'First the layout of the grid
            docRepos.SaveToRepository("Outbox", TreeList1.SaveLayoutToString, False)
            'then the openstate of the tree grid
            Dim gridState As String = TreeListViewState.SaveTreeStateToString(TreeList1)
            docRepos.SaveToRepository("Outbox_Stat", gridState, False)
            'then the custom editors
            docRepos.SaveToRepository("DocExplorer_CustomEditors", TreeList1.SaveCustomEditorsToString, False)

        Catch ex As Exception
            'Will use a default layout then
        End Try
    End Sub

    Private Sub SimpleButton4_Click(sender As Object, e As EventArgs) Handles SimpleButton4.Click
        ' Setting DialogResult closes the modal dialog; the caller gets Cancel here and OK from
        ' Send.
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub SimpleButton3_Click(sender As Object, e As EventArgs) Handles SimpleButton3.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    Private Sub TreeList1_PopupMenuShowing(sender As Object, e As DevExpress.XtraTreeList.PopupMenuShowingEventArgs) Handles TreeList1.PopupMenuShowing
        TreeListExtentions.TreeList_PopupMenuShowing(sender, e)
    End Sub
End Class
