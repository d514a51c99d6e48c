Imports System.IO
Imports velvatix

Namespace App001

    ''' <summary>DocEntry's rules: the folder walk, the extension filter and the Carbon status.</summary>
    Public Class DocEntryTests
        Implements IDisposable

        ''' <summary>
        ''' Each test instance builds its own temp tree, and Dispose removes it again.
        ''' </summary>
        Private ReadOnly _root As String = App001Env.MakeDocFolder()

        <Fact>
        Public Sub Folder2DocEntries_ListsFolderSubfoldersAndFilteredFilesAsATree()
            ' The list starts as Nothing and is read afterwards, so Folder2DocEntries must create
            ' it and hand it back through the parameter.
            Dim list As List(Of DocEntry) = Nothing
            ' The filter is a comma-separated list of extensions without dots. txt is not in it.
            DocEntry.Folder2DocEntries(_root, list, "doc,xls,xlsx,pptx")

            ' Folders first, a subfolder's files before the folder's own; notes.txt is filtered out.
            Assert.Equal({"audit", "sub", "plan"}, list.Take(3).Select(Function(d) d.DocumentName).ToArray())
            ' Entries after the first three come in an order the test does not pin down, hence the
            ' sort before comparing.
            Assert.Equal({"deck", "memo"}, list.Skip(3).Select(Function(d) d.DocumentName).OrderBy(Function(n) n).ToArray())
            ' ToDictionary throws on a duplicate key, so this line also checks that each name
            ' appears only once.
            Dim byName = list.ToDictionary(Function(d) d.DocumentName)
            Assert.Equal("Folder", byName("sub").DocType)
            ' ParentRowId points to the RowId of the containing folder: sub and memo belong to
            ' audit, and plan belongs to sub.
            Assert.Equal(byName("audit").RowId, byName("sub").ParentRowId)
            Assert.Equal(byName("sub").RowId, byName("plan").ParentRowId)
            Assert.Equal(byName("audit").RowId, byName("memo").ParentRowId)
        End Sub

        <Fact>
        Public Sub Folder2DocEntries_MissingFolderAddsNothing()
            Dim list As New List(Of DocEntry)
            DocEntry.Folder2DocEntries(Path.Combine(_root, "none"), list, "doc")
            Assert.Empty(list)
        End Sub

        <Fact>
        Public Sub SetToCarbon_OnlyFromMasterAndNeverForFolders()
            Dim file = DocEntry.NewDocEntry("xls", "plan.xls", "R1")
            Dim folder = DocEntry.NewDocEntry("Folder", "sub", "R2")
            file.SetToCarbon()
            folder.SetToCarbon()
            Assert.Equal("Carbon", file.Status)
            ' The folder keeps "Master", which is the starting status, because SetToCarbon leaves
            ' folders unchanged.
            Assert.Equal("Master", folder.Status)

            Dim list As New List(Of DocEntry)
            DocEntry.Folder2DocEntries(_root, list, "xls")
            ' This folder comes from the walk instead of NewDocEntry, which checks that walked
            ' folders follow the same rule.
            Dim dir = list.First(Function(d) d.DocType = "Folder")
            dir.SetToCarbon()
            Assert.NotEqual("Carbon", dir.Status)
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            App001Env.DeleteFolder(_root)
        End Sub
    End Class

    ''' <summary>Folders and settings the App001 tests share.</summary>
    Public Module App001Env
        ''' <summary>audit/ with memo.doc, notes.txt, deck.pptx and sub/plan.xls.</summary>
        Public Function MakeDocFolder() As String
            Dim _root = Path.Combine(Path.GetTempPath(), "app001_" & Guid.NewGuid().ToString("N"), "audit")
            Directory.CreateDirectory(Path.Combine(_root, "sub"))
            For Each f In {"memo.doc", "notes.txt", "deck.pptx", Path.Combine("sub", "plan.xls")}
                File.WriteAllText(Path.Combine(_root, f), "x")
            Next
            Return _root
        End Function


        Public Sub DeleteFolder(pRoot As String)
            Try
                Directory.Delete(Path.GetDirectoryName(pRoot), True)
            Catch ex As IOException
            End Try
        End Sub
    End Module
End Namespace
