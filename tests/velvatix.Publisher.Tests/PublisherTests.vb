Imports System.IO
Imports DevExpress.XtraBars.Ribbon
Imports DevExpress.XtraGrid
Imports velvatix.BO
Imports velvatix.Helper.UIServices
Imports velvatix.UI

''' <summary>
''' The tests share static StoreSettings, the registered file uploader and the storage emulator, so
''' this collection runs them one at a time.
''' </summary>
<CollectionDefinition("publisher", DisableParallelization:=True)>
Public Class PublisherCollection
End Class

<Collection("publisher")>
Public Class PublisherTests
    Inherits PublisherTestBase

    ''' <summary>Answers the open-file question with a fixed name, as a user picking that file would.</summary>
    Private Class ChosenFile
        Implements IFileUploader
        ''' <summary>
        ''' Set per test. An empty name models the user cancelling the open dialog.
        ''' </summary>
        Public Property Name As String
        ''' <summary>
        ''' All four parameters are ignored; only Name is returned.
        ''' </summary>
        Public Function AskImportFileName(pFilter As String, pPattern As String, pTitle As String, pInitialFile As String) As String Implements IFileUploader.AskImportFileName
            Return Name
        End Function
    End Class

    ''' <summary>
    ''' In the publish test, Older falls before the stored last-update time and Newer after it,
    ''' which splits the two topics into not-sent and sent.
    ''' </summary>
    Private Shared ReadOnly Older As New Date(2018, 3, 1, 8, 0, 0)
    Private Shared ReadOnly Newer As New Date(2018, 3, 20, 9, 30, 0)

    Private Function TwoTopicFile() As String
        ' Topics are given oldest first, so the newest-first grid order proves a sort and not
        ' insertion order.
        Return MakeHelpFile("manual.hmxz", Tuple.Create("old.xml", "Old topic", Older), Tuple.Create("new.xml", "New topic", Newer))
    End Function

    ''' <summary>
    ''' Only tool strips that are direct children of the form's direct child controls are searched.
    ''' Items placed deeper, or on the form itself, are not found.
    ''' </summary>
    Private Shared Function Items(pForm As Main) As List(Of ToolStripItem)
        Return pForm.Controls.OfType(Of Control).SelectMany(Function(c) c.Controls.OfType(Of ToolStrip)).
            SelectMany(Function(s) s.Items.OfType(Of ToolStripItem)).ToList()
    End Function

    Private Shared Sub Click(pForm As Main, pButton As String)
        ' Single throws if the button name is missing or appears twice, so a renamed button fails
        ' the test loudly.
        Items(pForm).OfType(Of ToolStripButton).Single(Function(b) b.Name = pButton).PerformClick()
    End Sub

    Private Shared Function GridRows(pForm As Main) As List(Of Topic)
        ' The cast assumes the grid is bound to a List(Of Topic). The bound instance itself is
        ' returned, which lets a test check identity with Assert.Same.
        Return DirectCast(pForm.Controls.OfType(Of GridControl).Single().DataSource, List(Of Topic))
    End Function

    Private Function OpenMain(pUploader As ChosenFile) As Main
        Dim _main As New Main
        ' The uploader is registered before the form is shown, so every later open click asks this
        ' ChosenFile.
        FileUploadService.RegisterUIService(pUploader)
        _main.Show()
        Return _main
    End Function

    <Fact>
    Public Sub Start_ShowsTasksEmptyGridAndNoRecords()
        Using _main = OpenMain(New ChosenFile)
            Dim _texts = Items(_main).Select(Function(i) i.Text).ToList()
            ' Subset means all five labels must be among the item texts, while other items may
            ' exist too. "RECORDS : 0" is the counter before any file is loaded.
            Assert.Subset(New HashSet(Of String)(_texts), New HashSet(Of String)({"Open help file", "Refresh", "Send Updated", "Publish to Azure", "RECORDS : 0"}))
            Assert.Empty(GridRows(_main))
        End Using
    End Sub

    <Fact>
    Public Sub OpenHelpFile_ListsTopicsNewestFirst_CountsAndFitsThem_AndCancelKeepsThem()
        Dim _uploader As New ChosenFile With {.Name = TwoTopicFile()}
        Using _main = OpenMain(_uploader)
            Click(_main, "btnOpen")
            Dim _rows = GridRows(_main)
            ' new.xml comes first because its entry time, Newer, is the later one.
            Assert.Equal({"new.xml", "old.xml"}, _rows.Select(Function(t) t.ID).ToArray())
            Assert.Equal({"New topic", "Old topic"}, _rows.Select(Function(t) t.Name).ToArray())
            Assert.Contains("RECORDS : 2", Items(_main).Select(Function(i) i.Text))
            Dim _table = _main.Controls.OfType(Of GridControl).Single().Controls.OfType(Of DataGridView).Single()
            ' The fitted name column must be at least as wide as "New topic" measured in the
            ' grid's font, and at most 400.
            Assert.InRange(_table.Columns("colName").Width, TextRenderer.MeasureText("New topic", _table.Font).Width, 400)
            ' Cancelling the dialog must leave the very same list instance bound, not a reloaded
            ' or empty one.
            _uploader.Name = String.Empty
            Click(_main, "btnOpen")
            Assert.Same(_rows, GridRows(_main))
        End Using
    End Sub

    <Fact>
    Public Sub GetTopics_OfAFileThatIsNotHmxz_IsEmpty()
        Dim _zip = TwoTopicFile()
        ' The copy has the same zip content and differs only in extension, and the test expects no
        ' topics from it, just as for a path that does not exist.
        Dim _other = Path.ChangeExtension(_zip, ".zip")
        File.Copy(_zip, _other)
        Assert.Empty(New HelpReader(_other).GetTopics())
        Assert.Empty(New HelpReader(Path.Combine(Folder, "missing.hmxz")).GetTopics())
    End Sub

    <Fact>
    Public Sub Topics_AreCachedUntilInvalidated()
        Dim _file = MakeHelpFile("one.hmxz", Tuple.Create("a.xml", "A", Older))
        Dim _reader As New HelpReader(_file)
        Dim _first = _reader.GetTopics()
        ' The file under the same path is swapped for one with two topics. The reader must keep
        ' returning the first list instance until InvalidateCached, after which it reads both
        ' topics.
        File.Delete(_file)
        File.Move(MakeHelpFile("two.hmxz", Tuple.Create("a.xml", "A", Older), Tuple.Create("b.xml", "B", Newer)), _file)
        Assert.Same(_first, _reader.GetTopics())
        _reader.InvalidateCached()
        Assert.Equal(2, _reader.GetTopics().Count)
    End Sub

    <Fact>
    Public Sub Publish_MailsEachSpcSubscriber_TheTopicsUpdatedSinceLastUpdate()
        AddSubscriber("ann@example.com", "SPC")
        AddSubscriber("bob@example.com", "SPC")
        AddSubscriber("eve@example.com", "OTHER")
        ' The subject line is expected to show this value through SmartDate's text, not the stored
        ' string itself.
        Dim _since As New Date(2018, 3, 11, 7, 25, 2, DateTimeKind.Utc)
        Dim _repository As New BO.Azure.Repository(String.Empty)
        ' The last-update time is stored as an ISO string ending in Z, so it is UTC. It lies
        ' between Older and Newer.
        _repository.SaveToRepository("HelpUpdateUntill", "2018-03-11T07:25:02.187Z")
        Using _main = OpenMain(New ChosenFile With {.Name = TwoTopicFile()})
            Click(_main, "btnOpen")
            ' Both Publish and Send Updated are clicked. Four mails are expected: one per SPC
            ' subscriber for each of the two clicks. The OTHER subscriber gets none, and every
            ' mail lists only new.xml.
            Click(_main, "btnPublishToAzure")
            Click(_main, "btnSendUpdate")
        End Using
        Dim _mails = Mails()
        Assert.Equal(4, _mails.Length)
        Assert.Equal(2, _mails.Count(Function(m) m.Contains("ann@example.com")))
        Assert.DoesNotContain(_mails, Function(m) m.Contains("eve@example.com"))
        Dim _subject = "Subject: Documentation update at " & New Csla.SmartDate(_since).Text
        Assert.All(_mails, Sub(m)
                               Assert.Contains(_subject, m)
                               Assert.Contains("new.xml", m)
                               Assert.DoesNotContain("old.xml", m)
                           End Sub)
        ' Exactly one MCD row must exist after both clicks. Its contents are not checked here.
        Assert.Single(DataStore.Load("MCD").Rows)
    End Sub

    <Fact>
    Public Sub Publish_WithNoLastUpdate_SendsAllTopics_AndWithNoFileDoesNothing()
        AddSubscriber("ann@example.com", "SPC")
        Using _main = OpenMain(New ChosenFile With {.Name = TwoTopicFile()})
            ' Before any file is opened, sending produces no mail at all.
            Click(_main, "btnSendUpdate")
            Assert.Empty(Mails())
            Click(_main, "btnOpen")
            Click(_main, "btnSendUpdate")
        End Using
        ' With no stored last update, the single SPC subscriber gets one mail listing both topics.
        Dim _mail = Assert.Single(Mails())
        Assert.Contains("new.xml", _mail)
        Assert.Contains("old.xml", _mail)
    End Sub
End Class
