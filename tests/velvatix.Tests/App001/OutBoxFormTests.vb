Imports System.IO
Imports DevExpress.Utils.Menu
Imports DevExpress.XtraTreeList
Imports velvatix
Imports velvatix.Helper
Imports velvatix.UI.Extensions

Namespace App001

    ''' <summary>
    ''' The DocExplorer, OutBoxForm and shell tests share static settings and open forms, so this
    ''' collection runs them one after another.
    ''' </summary>
    <CollectionDefinition("app001", DisableParallelization:=True)>
    Public Class App001Collection
    End Class

    ''' <summary>OutBoxForm: the outbox tree, Send/Close, its kept layout; the tree's context menu.</summary>
    <Collection("app001")>
    Public Class OutBoxFormTests
        Implements IDisposable

        Private ReadOnly _root As String = App001Env.MakeDocFolder()
        Private ReadOnly _list As New List(Of DocEntry)

        Public Sub New()
            FileRepository.UserDataFolder = Path.Combine(Path.GetDirectoryName(_root), "user")
            ' Filtering on xls alone yields three entries: the audit folder, sub and plan.
            DocEntry.Folder2DocEntries(_root, _list, "xls")
        End Sub

        <Fact>
        Public Sub SendClosesWithOkCloseWithCancelAndTheLayoutIsKept()
            ' Runs once pressing Send and once pressing Close, with a fresh form each time. Both
            ' passes write the layout that the final assertion reads.
            For Each send In {True, False}
                Using box As New OutBoxForm(_list)
                    box.Show()
                    Application.DoEvents()
                    Assert.Equal(3, box.TreeList1.AllNodesCount)
                    ' The recipient choice shows its four items from the start, the designer's value chosen.
                    Dim radios = box.RadioGroup1.Controls(0).Controls.OfType(Of RadioButton)()
                    ' Both counts are compared as a pair: four buttons in all, and exactly one of
                    ' them checked with the designer's default text.
                    Assert.Equal({4, 1}, {radios.Count(), radios.Where(Function(r) r.Checked AndAlso r.Text = "Bittorent Sync").Count()})
                    If send Then box.SimpleButton3.PerformClick() Else box.SimpleButton4.PerformClick()
                    Assert.Equal(If(send, DialogResult.OK, DialogResult.Cancel), box.DialogResult)
                    box.Close()
                End Using
            Next
            ' The kept layout is read back from SettingsDir under "Outbox". Finding the field name
            ' there shows that the columns were saved.
            Assert.Contains("DocumentName", New FileRepository(FileRepositorySubFolder.SettingsDir).LoadFromRepository("Outbox", False))
        End Sub

        <Fact>
        Public Sub TreeMenuItemsActOnTheTreeAndAColumnEditorIsRestoredNextTime()
            Using box As New OutBoxForm(_list)
                box.Show()
                Application.DoEvents()
                box.TreeList1.ExpandAll()
                ' HitInfoType.Empty with no column stands for a right-click on blank tree space,
                ' which offers the tree-wide items.
                ClickMenuItem(box.TreeList1, HitInfoType.Empty, Nothing, "CollapseAll")
                Assert.False(box.TreeList1.Nodes(0).Expanded)
                ' Best Fit gives the column at least its caption's width.
                Dim name = box.TreeList1.Columns.ColumnByFieldName("DocumentName")
                ClickMenuItem(box.TreeList1, HitInfoType.Column, name, "BestFit")
                ' The lower bound is the caption measured in the tree's font, and the upper bound
                ' is 400.
                Assert.InRange(name.Width, TextRenderer.MeasureText(name.GetCaption(), box.TreeList1.Font).Width, 400)
                ' Choosing MemoEdit on DocRef sets that column's editor. The second form must come
                ' up with the same editor, so the choice is stored when the form closes.
                ClickMenuItem(box.TreeList1, HitInfoType.Column, box.TreeList1.Columns.ColumnByFieldName("DocRef"), "MemoEdit")
                box.Close()
            End Using
            Using box As New OutBoxForm(_list)
                box.Show()
                Application.DoEvents()
                Assert.IsType(Of DevExpress.XtraEditors.Repository.RepositoryItemMemoEdit)(box.TreeList1.Columns.ColumnByFieldName("DocRef").ColumnEdit)
                box.Close()
            End Using
        End Sub

        ''' <summary>Opens the tree's context menu on the given place and clicks the item named pName (also in submenus).</summary>
        Friend Shared Sub ClickMenuItem(pTree As TreeList, pHit As HitInfoType, pColumn As Columns.TreeListColumn, pName As String)
            ' Builds the arguments the tree would raise for a right-click, with a hit info saying
            ' where the click landed. The position itself is left at Point.Empty.
            Dim e As New PopupMenuShowingEventArgs(New Menu.TreeListMenu(pTree), Point.Empty, New TreeListHitInfo With {.HitInfoType = pHit, .Column = pColumn})
            ' Calling the shared handler directly fills the menu without a real mouse event.
            TreeListExtentions.TreeList_PopupMenuShowing(pTree, e)
            ' Submenus are flattened one level only. Items nested deeper would not be found.
            Dim items = e.Menu.Items.SelectMany(Function(i) If(TypeOf i Is DXSubMenuItem, CType(i, DXSubMenuItem).Items.AsEnumerable, {i}))
            ' Each menu item's Tag holds a tuple whose first element is the command name, and ?.
            ' turns a missing Tag into no match. Single requires exactly one item with pName.
            items.Single(Function(i) CType(i.Tag, Tuple(Of String, TreeList, Columns.TreeListColumn))?.Item1 = pName).GenerateClickEvent()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            App001Env.DeleteFolder(_root)
        End Sub
    End Class
End Namespace
