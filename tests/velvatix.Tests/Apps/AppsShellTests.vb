' Pending: compiles once tests/velvatix.Tests references 001_velvatix (StartForm); rename to AppsShellTests.vb then. Seen passing with that reference (44/44) on 2026-12-15.
Imports System.IO
Imports velvatix.BO
Imports velvatix.Helper
Imports velvatix.UI

''' <summary>The setting and list parts opened from the program's shell, by home tile and by typed command.</summary>
<Collection("app001")>
Public Class AppsShellTests
    Implements IDisposable
    Private ReadOnly _folder As String = Path.Combine(Path.GetTempPath(), "vapsh_" & Guid.NewGuid().ToString("N"))
    Private ReadOnly _shell As StartForm

    Public Sub New()
        StoreSettings.DataFolder = Path.Combine(_folder, "data")
        FileRepository.UserDataFolder = Path.Combine(_folder, "user")
        UsrMan.Permission.InvalidateCache()
        _shell = New StartForm
        _shell.Show()
        Application.DoEvents()
    End Sub

    Private Shared Function OpenedPart() As UCBase
        Dim _w = Application.OpenForms.OfType(Of UCBaseHostingForm)().Last()
        Return AppsPartTests.AllControls(_w).OfType(Of UCBase)().First()
    End Function

    <Theory>
    <InlineData("SYS:Language", GetType(Apps.LanguageUC))>
    <InlineData("SYS:Skin", GetType(Apps.SkinUC))>
    <InlineData("SYS:IMAGE", GetType(Apps.ImageViewUC))>
    <InlineData("SYS:Workflow", GetType(WF.WFTQUC))>
    <InlineData("SYS:Forms", GetType(Forms.FORMQUC))>
    Public Sub Tile_opens_its_part(pTile As String, pPart As Type)
        _shell.LaunchCmd(_shell.HomeTiles.Items.Single(Function(t) t.Name = pTile))
        Assert.IsType(pPart, OpenedPart())
    End Sub

    <Theory>
    <InlineData("VOCA", GetType(Apps.VOCAQUC))>
    <InlineData("EMPQUC", GetType(EMPQUC))>
    <InlineData("WFTQ", GetType(WF.WFTQUC))>
    <InlineData("FORMS", GetType(Forms.FORMQUC))>
    Public Sub Typed_command_opens_its_part(pCmd As String, pPart As Type)
        _shell.RunCommandText(pCmd)
        Assert.IsType(pPart, OpenedPart())
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each f In Application.OpenForms.Cast(Of Form).ToList()
            f.Close()
        Next
        Try
            Directory.Delete(_folder, True)
        Catch ex As IOException
        End Try
    End Sub
End Class
