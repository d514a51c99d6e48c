Imports System.IO
Imports velvatix.BO
Imports velvatix.Helper
Imports velvatix.Helper.Context
Imports velvatix.UI

''' <summary>A shell stand-in for the tests: keeps the commands and alerts the parts send.</summary>
Public Class AppsHost
    Inherits Form
    Implements IContainerHost
    ''' <summary>
    ''' Each command a part sends through the host is appended here in order; tests read the last
    ''' one to see what an action sent.
    ''' </summary>
    Public ReadOnly Cmds As New List(Of velvatixCmdArgs)
    ''' <summary>
    ''' Alerts are collected instead of shown; tests check that none, or no "ErrorAlert", arrived.
    ''' </summary>
    Public ReadOnly Alerts As New List(Of velvatixCmdArgs)
    ''' <summary>
    ''' Tile activations are ignored.
    ''' </summary>
    Public Sub LaunchCmd(pActivator As DevExpress.XtraBars.Docking2010.Views.WindowsUI.BaseTile) Implements IContainerHost.LaunchCmd
    End Sub
    ''' <summary>
    ''' Besides recording, a "lang" command switches SatResourceProxy.CurrentLanguage to the
    ''' command's Id, so resource texts follow the language a part picks.
    ''' </summary>
    Public Sub LaunchCmd(CmdArgs As velvatixCmdArgs, Optional FormClosingHandler As FormClosingEventHandler = Nothing) Implements IContainerHost.LaunchCmd
        Cmds.Add(CmdArgs)
        If CmdArgs.ShortCut = "lang" Then SatResourceProxy.CurrentLanguage = CmdArgs.Id
    End Sub
    Public Sub Alert(Args As velvatixCmdArgs) Implements IContainerHost.Alert
        Alerts.Add(Args)
    End Sub
    Public Sub PartClose(part As DevExpress.XtraBars.Docking2010.Views.WindowsUI.IContentContainer) Implements IContainerHost.PartClose
    End Sub
    ''' <summary>
    ''' Returning Nothing means the host reports no part as already open.
    ''' </summary>
    Public Function FindPart(CmdArgs As velvatixCmdArgs) As UCBase Implements IContainerHost.FindPart
        Return Nothing
    End Function
End Class

''' <summary>The setting and list parts, opened as the shell opens them (UCPartFactory.GetPart) in a fresh data folder.</summary>
<Collection("store")>
Public Class AppsPartTests
    Implements IDisposable
    ''' <summary>
    ''' One folder per instance, deleted in Dispose, as in AppsDialogTests.
    ''' </summary>
    Private ReadOnly _folder As String = Path.Combine(Path.GetTempPath(), "vapps_" & Guid.NewGuid().ToString("N"))
    ''' <summary>
    ''' Dispose disposes this form, which also disposes the parts added to its Controls.
    ''' </summary>
    Private ReadOnly _host As New AppsHost

    ''' <summary>
    ''' Runs before every test. Besides pointing storage at the fresh folder, it resets the language
    ''' to "EN", puts the host in Csla's LocalContext under "theStartForm", and drops the VOCA and
    ''' resource caches, which are static and would otherwise carry entries read from another test's
    ''' folder.
    ''' </summary>
    Public Sub New()
        StoreSettings.DataFolder = _folder
        velvatixContext.CurrentUserCode = "ANNA"
        FileRepository.UserDataFolder = Path.Combine(_folder, "user")
        SatResourceProxy.CurrentLanguage = "EN"
        Csla.ApplicationContext.LocalContext("theStartForm") = _host
        PS.VOCAs.InvalidateCache()
        RESInfoList.InvalidateCache()
    End Sub

    Private Function Open(pCmd As String) As UCBase
        ' Wraps a bare command name in velvatixCmdArgs for the overload below.
        Return Open(New velvatixCmdArgs(pCmd))
    End Function

    ''' <summary>Opens the part the command names in the host and shows it (its Load runs).</summary>
    Private Function Open(pArgs As velvatixCmdArgs) As UCBase
        Dim _part = UCPartFactory.GetPart(pArgs)
        ' A part factory that falls back to ErrorUC fails the test, with the command's ShortCut in
        ' the message.
        Assert.False(TypeOf _part Is ErrorUC, pArgs.ShortCut & " gives ErrorUC")
        ' Wiring to the host before the part is added and shown means what it sends lands in Cmds
        ' and Alerts.
        _part.WireUpTo(_host)
        _host.Controls.Add(_part)
        ' Showing the host and pumping messages once lets the part's Load and any queued messages
        ' run before the test touches it.
        _host.Show()
        Application.DoEvents()
        Return _part
    End Function

    Friend Shared Function AllControls(pControl As Control) As IEnumerable(Of Control)
        ' Depth-first flattening: each child is followed by all of its descendants, and pControl
        ' itself is left out; a form holding a panel with a button yields the panel, then the
        ' button.
        Return pControl.Controls.Cast(Of Control)().SelectMany(Function(c) {c}.Concat(AllControls(c)))
    End Function

    ''' <summary>Answers the next modal window (message box) with pResult while pAct runs.</summary>
    Private Shared Sub Answering(pResult As DialogResult, pAct As Action)
        ' The same polling idea as AppsDialogTests.Answering, but untyped: any modal form open at
        ' a tick gets pResult, for windows whose type the test does not name.
        Dim _t As New Timer With {.Interval = 200}
        AddHandler _t.Tick, Sub()
                                ' ToList takes a snapshot, so the loop never walks the live
                                ' OpenForms collection while forms close.
                                For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                    ' In a single-line If both statements after Then are
                                    ' conditional, so the timer stops only once a modal form was
                                    ' answered; a tick with none keeps polling.
                                    If f.Modal Then f.DialogResult = pResult : _t.Stop()
                                Next
                            End Sub
        _t.Start()
        Try
            pAct()
        Finally
            _t.Dispose()
        End Try
    End Sub

    <Fact> Public Sub Language_slider_sends_lang_and_texts_change()
        Dim _part = Open("LanguageUC")
        Dim _slider = _part.Controls.Find("ImageSlider1", True).OfType(Of DevExpress.XtraEditors.Controls.ImageSlider)().Single()
        ' Three images: index 0 must send "VI", 1 "RU", and 2 bring back the English texts.
        Assert.Equal(3, _slider.Images.Count)
        _slider.SetCurrentImageIndex(0)
        ' Last with a predicate picks the latest "lang" command, skipping any other command sent
        ' meanwhile.
        Assert.Equal("VI", _host.Cmds.Last(Function(c) c.ShortCut = "lang").Id)
        _slider.SetCurrentImageIndex(1)
        Assert.Equal("RU", _host.Cmds.Last().Id)
        ' The host handler switched CurrentLanguage, so ResStr must already return the Russian
        ' text.
        Assert.Equal("Язык", SatResourceProxy.ResStr("Language"))
        _slider.SetCurrentImageIndex(0)
        Assert.Equal("Ngôn ngữ", SatResourceProxy.ResStr("Language"))
        _slider.SetCurrentImageIndex(2)
        Assert.Equal("Language", SatResourceProxy.ResStr("Language"))
        ' Setup from the language part must launch the "VOCA" command.
        _part.LaunchAction("Setup")
        Assert.Equal("VOCA", _host.Cmds.Last().ShortCut)
        ' Leaving the slider at "VI" before closing lets the reopened part show whether it starts
        ' from the current language.
        _slider.SetCurrentImageIndex(0)
        _host.Controls.Remove(_part)
        _host.Hide()
        Dim _again = Open("LanguageUC")
        Assert.Equal("VI", SatResourceProxy.CurrentLanguage)
        ' The new part must open at index 0, the image for "VI".
        Assert.Equal(0, _again.Controls.Find("ImageSlider1", True).OfType(Of DevExpress.XtraEditors.Controls.ImageSlider)().Single().CurrentImageIndex)
    End Sub

    <Fact> Public Sub Voca_lists_transfers_in_deletes_and_refreshes()
        Dim _xml = Path.Combine(_folder, "in.xml")
        Directory.CreateDirectory(_folder)
        ' One entry with two translations, in the attribute form ReadVocas reads.
        File.WriteAllText(_xml, "<VOCAs><VOCA VocaItem=""Language"" Translation1=""Ngôn ngữ"" Translation2=""Язык"" /></VOCAs>")
        PS.VOCAs.ReadVocas(_xml)
        ' The cache is dropped so GetVOCAs rereads the store with the imported entry.
        PS.VOCAs.InvalidateCache()
        Dim _part = Open("VOCA")
        Dim _grid = _part.Controls.Find("GridControl1", True).OfType(Of DevExpress.XtraGrid.GridControl)().Single()
        Assert.Contains(CType(_grid.DataSource, PS.VOCAs), Function(v) v.VocaItem = "Language")
        Assert.Contains("Язык", PS.VOCAs.GetVOCAs().ToXML)
        Dim _view = CType(_grid.MainView, DevExpress.XtraGrid.Views.Grid.GridView)
        ' _n is counted before the delete, so the expectation is relative to the seeded plus
        ' imported entries.
        Dim _n = PS.VOCAs.GetVOCAs().Count
        _view.FocusedRowHandle = 0
        _view.SelectRow(0)
        ' Delete asks for confirmation, which the timer answers with OK.
        Answering(DialogResult.OK, Sub() _part.LaunchAction("Delete"))
        ' If an alert arrived, the message lists each one as ShortCut:Id:BO to show why.
        Assert.True(_host.Alerts.Count = 0, String.Join(";", _host.Alerts.Select(Function(a) a.ShortCut & ":" & a.Id & ":" & Convert.ToString(a.BO))))
        Assert.Equal(_n - 1, PS.VOCAs.GetVOCAs().Count)
        _part.LaunchAction("Refresh")
        Assert.Equal(_n - 1, CType(_grid.DataSource, PS.VOCAs).Count)
        ' Assert.Same requires the grid after Refresh to be bound to the very instance GetVOCAs
        ' returns, not a copy.
        Assert.Same(PS.VOCAs.GetVOCAs(), _grid.DataSource)
    End Sub

    <Fact> Public Sub Voca_offers_its_commands_as_actions_and_Amend_opens_the_rows_to_editing()
        Dim _part = Open("VOCA")
        Dim _offered = _part.MyActions().Select(Function(a) a.Description).ToList()
        ' Assert.Subset checks that the second set lies within the first, so all five commands
        ' must be offered; their names go through ResStr because descriptions are in the current
        ' language.
        Assert.Subset(New HashSet(Of String)(_offered), New HashSet(Of String)({"Amend", "Post", "Delete", "TransferIn", "TransferOut"}.Select(Function(c) SatResourceProxy.ResStr(c))))
        ' Amend is run through its action's Command, not LaunchAction.
        _part.MyActions().Single(Function(a) a.Description = SatResourceProxy.ResStr("Amend")).Command.Execute(Nothing)
        Dim _grid = _part.Controls.Find("GridControl1", True).OfType(Of DevExpress.XtraGrid.GridControl)().Single()
        Assert.Equal(DevExpress.Utils.DefaultBoolean.True, CType(_grid.MainView, DevExpress.XtraGrid.Views.Grid.GridView).OptionsBehavior.AllowAddRows)
        ' Both the grid view and the DataGridView inside the GridControl must be editable after
        ' Amend.
        Assert.False(_grid.Controls.OfType(Of DataGridView)().Single().ReadOnly)
    End Sub

    Private Shared Function View(pPart As UCBase) As DevExpress.XtraGrid.Views.Grid.GridView
        Return CType(pPart.Controls.Find("GridControl1", True).OfType(Of DevExpress.XtraGrid.GridControl)().Single().MainView, DevExpress.XtraGrid.Views.Grid.GridView)
    End Function

    <Fact> Public Sub Voca_posts_an_amended_translation_to_the_store_and_the_language_texts()
        Dim _part = Open("VOCA")
        Dim _view = View(_part)
        _part.LaunchAction("Amend")
        ' Single finds the one row handle whose VocaItem is "Vocabulary" and fails on none or
        ' several; its Translation3 is then changed.
        _view.SetRowCellValue(Enumerable.Range(0, _view.RowCount).Single(Function(h) CStr(_view.GetRowCellValue(h, "VocaItem")) = "Vocabulary"), "Translation3", "Glossary")
        _part.LaunchAction("Post")
        ' Dropping the cache and reading again proves Post wrote to the store, not only to the
        ' list in memory.
        PS.VOCAs.InvalidateCache()
        Assert.Equal("Glossary", PS.VOCAs.GetVOCAs().Single(Function(v) v.VocaItem = "Vocabulary").Translation3)
        ' With the language "EN" from the constructor, the test expects ResStr to follow
        ' Translation3 right after Post.
        Assert.Equal("Glossary", SatResourceProxy.ResStr("Vocabulary"))
    End Sub

    <Fact> Public Sub Voca_reopens_with_the_columns_its_saved_layout_hides()
        Dim _part = Open("VOCA")
        View(_part).Columns("Translation4").Visible = False
        ' SaveLayout stores the hidden column; removing the part and opening a new one checks that
        ' the stored layout is applied on load.
        _part.SaveLayout()
        _host.Controls.Remove(_part)
        Assert.False(View(Open("VOCA")).Columns("Translation4").Visible)
    End Sub

    <Fact> Public Sub Voca_transfers_in_an_xml_file_and_out_to_a_file()
        Directory.CreateDirectory(_folder)
        Dim _in = Path.Combine(_folder, "in.xml"), _out = Path.Combine(_folder, "out.xml")
        File.WriteAllText(_in, "<VOCAs><VOCA VocaItem=""Ready"" Translation1=""Sẵn sàng"" Translation2=""Готово"" /></VOCAs>")
        Dim _part = Open("VOCA")
        ' TransferIn opens an AskDataSource, answered by typing the path and clicking the
        ' read-file button.
        AppsDialogTests.Answering(Of AskDataSource, Boolean)(Sub(f)
                                                                 AppsDialogTests.Find(Of Control)(f, "txtImportFile").Text = _in
                                                                 AppsDialogTests.Click(AppsDialogTests.Find(Of Control)(f, "btnReadFile"))
                                                             End Sub, Function()
                                                                          _part.LaunchAction("TransferIn")
                                                                          Return True
                                                                      End Function)
        Assert.Equal("Готово", PS.VOCAs.GetVOCAs().Single(Function(v) v.VocaItem = "Ready").Translation2)
        ' Switching to "VI" checks that Translation1 of the imported entry feeds the Vietnamese
        ' texts.
        SatResourceProxy.CurrentLanguage = "VI"
        Assert.Equal("Sẵn sàng", SatResourceProxy.ResStr("Ready"))
        ' TransferOut opens a save dialog of no named type, so Of Form matches it; the file box is
        ' the first editable drop-down combo, and the button is found by caption with the "&"
        ' mnemonic marker removed.
        AppsDialogTests.Answering(Of Form, Boolean)(Sub(f)
                                                        Dim _name = AllControls(f).OfType(Of ComboBox)().First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown)
                                                        _name.Text = _out
                                                        AppsDialogTests.Click(AllControls(f).OfType(Of Button)().First(Function(b) b.Text.Replace("&", "") = "Save"))
                                                    End Sub, Function()
                                                                 _part.LaunchAction("TransferOut")
                                                                 Return True
                                                             End Function)
        Assert.Contains("Готово", File.ReadAllText(_out))
    End Sub

    <Fact> Public Sub Voca_transfers_in_from_the_clipboard()
        ' Tab-separated text with a header row of column names and a data row split by a line
        ' feed, which TransferIn reads from the clipboard.
        Clipboard.SetText("VocaItem" & vbTab & "Translation1" & vbTab & "Translation2" & vbLf & "Save" & vbTab & "Lưu" & vbTab & "Сохранить")
        Dim _part = Open("VOCA")
        AppsDialogTests.Answering(Of AskDataSource, Boolean)(Sub(f) AppsDialogTests.Click(AppsDialogTests.Find(Of Control)(f, "btnReadClipboard")),
                                                             Function()
                                                                 _part.LaunchAction("TransferIn")
                                                                 Return True
                                                             End Function)
        Assert.Equal("Сохранить", PS.VOCAs.GetVOCAs().Single(Function(v) v.VocaItem = "Save").Translation2)
    End Sub

    <Fact> Public Sub Skin_gallery_lists_skins()
        Dim _part = Open("SkinUC")
        Dim _gallery = _part.Controls.Find("GalleryControl1", True).Single()
        ' Gallery items are reached as CheckBox controls whose Tag holds the GalleryItem.
        Dim _skins = AllControls(_gallery).OfType(Of CheckBox)().ToList()
        Assert.True(_skins.Count > 1)
        ' A skin other than the current one is picked so that the click visibly changes the
        ' default skin.
        Dim _other = _skins.First(Function(b) CType(b.Tag, DevExpress.XtraBars.Ribbon.GalleryItem).Caption <> DevExpress.LookAndFeel.UserLookAndFeel.Default.SkinName)
        Dim _name = CType(_other.Tag, DevExpress.XtraBars.Ribbon.GalleryItem).Caption
        GetType(Control).GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(_other, {EventArgs.Empty})
        Assert.Equal(_name, DevExpress.LookAndFeel.UserLookAndFeel.Default.SkinName)
        Dim _shown As String = Nothing
        ' A separate timer here captures the PropertiesDialog's caption before answering it, which
        ' Answering does not return.
        Dim _t As New Timer With {.Interval = 200}
        AddHandler _t.Tick, Sub()
                                Dim f = Application.OpenForms.OfType(Of PropertiesDialog)().FirstOrDefault()
                                If f IsNot Nothing Then _shown = f.Text : f.DialogResult = DialogResult.OK : _t.Stop()
                            End Sub
        _t.Start()
        _part.LaunchAction("Setup")
        _t.Dispose()
        Assert.Equal("Properties", _shown)
    End Sub

    <Fact> Public Sub Image_lists_resources_locks_and_deletes()
        ' The image uploaded as "logo" is expected to be listed as "logo.png"; the shape keeps its
        ' name.
        Apps.ResourceRepository.UploadImage("logo", New Bitmap(8, 8))
        ShapeRepository.UploadShape("land.shp", {1, 2, 3})
        Dim _part = Open("ImageViewUC")
        Dim _cards = _part.Controls.OfType(Of UI.Controls.velvatixCarouselView)().Single()
        Dim _list = CType(_cards.DataSource, List(Of RESInfo))
        ' The codes are sorted because the carousel's order is not what is tested.
        Assert.Equal({"land.shp", "logo.png"}, _list.Select(Function(r) r.Code).OrderBy(Function(c) c).ToArray())
        Dim _logo = _list.FindIndex(Function(r) r.Code = "logo.png")
        _cards.View1.SelectRow(_logo)
        ' Lock must mark the selected resource with Suspend "S".
        _part.LaunchAction("Lock")
        Assert.Equal("S", RES.GetRES("Image", "logo.png").Suspend)
        ' A file copied straight into the images folder, without an upload, must still appear
        ' after Refresh.
        File.WriteAllBytes(Path.Combine(_folder, "images", "copied.png"), File.ReadAllBytes(Path.Combine(_folder, "images", "logo.png")))
        _part.LaunchAction("Refresh")
        Assert.Contains(CType(_cards.DataSource, List(Of RESInfo)), Function(r) r.Code = "copied.png")
        ' The index is looked up again because the new entry can shift positions.
        _logo = CType(_cards.DataSource, List(Of RESInfo)).FindIndex(Function(r) r.Code = "logo.png")
        ' The copy is removed and the selection cleared so that Delete acts on "logo.png" alone
        ' and "land.shp" is what remains.
        File.Delete(Path.Combine(_folder, "images", "copied.png"))
        _cards.View1.ClearSelection()
        _cards.View1.SelectRow(_logo)
        _part.LaunchAction("Delete")
        _part.LaunchAction("Refresh")
        Assert.Equal({"land.shp"}, CType(_cards.DataSource, List(Of RESInfo)).Select(Function(r) r.Code).ToArray())
        Assert.Empty(_host.Alerts.Where(Function(a) a.ShortCut = "ErrorAlert"))
    End Sub

    <Fact> Public Sub Image_uploads_chosen_images_and_shapes()
        Directory.CreateDirectory(_folder)
        Dim _png = Path.Combine(_folder, "flag.png"), _shp = Path.Combine(_folder, "map.shp")
        Using b As New Bitmap(4, 4)
            b.Save(_png, Imaging.ImageFormat.Png)
        End Using
        File.WriteAllBytes(_shp, {9, 9})
        Dim _part = Open("ImageViewUC")
        For Each _f In {_png, _shp}
            ' A copy per iteration for the lambda to capture.
            Dim _name = _f
            AppsDialogTests.Answering(Of Form, Boolean)(Sub(f)
                                                            ' Each upload opens an open-file dialog, filled like
                                                            ' the save dialog above but confirmed with "Open".
                                                            AllControls(f).OfType(Of ComboBox)().First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = _name
                                                            AppsDialogTests.Click(AllControls(f).OfType(Of Button)().First(Function(b) b.Text.Replace("&", "") = "Open"))
                                                        End Sub, Function()
                                                                     _part.LaunchAction("Upload")
                                                                     Return True
                                                                 End Function)
        Next
        Dim _cards = _part.Controls.OfType(Of UI.Controls.velvatixCarouselView)().Single()
        Assert.Equal({"flag.png", "map.shp"}, CType(_cards.DataSource, List(Of RESInfo)).Select(Function(r) r.Code).OrderBy(Function(c) c).ToArray())
    End Sub

    <Fact> Public Sub Empq_shows_the_employees_refreshes_and_keeps_its_layout()
        Dim _t As New DataTable("EMP")
        _t.Columns.Add("EmplCode") : _t.Columns.Add("FirstName")
        _t.Rows.Add("E01", "Anna")
        ' DataStore.Save writes the table under its name "EMP"; the second save after adding "E02"
        ' must show up on Refresh.
        DataStore.Save(_t)
        Dim _part = Open("EMPQUC")
        Dim _grid = _part.Controls.Find("GridControl1", True).OfType(Of DevExpress.XtraGrid.GridControl)().Single()
        Assert.Equal("E01", CType(_grid.DataSource, HR.EMPInfoList).Single().EmplCode)
        _t.Rows.Add("E02", "Ivan")
        DataStore.Save(_t)
        _part.LaunchAction("Refresh")
        Assert.Equal({"E01", "E02"}, CType(_grid.DataSource, HR.EMPInfoList).Select(Function(x) x.EmplCode).ToArray())
        _part.SaveLayout()
        ' SaveLayout must store a layout under "EMP" containing "UCSheetLayout"; cmnResetLayout
        ' must then clear it.
        Assert.Contains("UCSheetLayout", New LayoutRepository().GetLayout("EMP"))
        _part.LaunchAction("cmnResetLayout")
        Assert.True(String.IsNullOrEmpty(New LayoutRepository().GetLayout("EMP")))
        Assert.Empty(_host.Alerts.Where(Function(a) a.ShortCut = "ErrorAlert"))
    End Sub

    <Fact> Public Sub Seeded_tables_start_the_vocabulary_and_the_employees()
        ' Nothing is written first, so these values come from the tables seeded in the fresh
        ' folder: two employees, "Vocabulary" with its Russian text, and a "VI" vocabulary file.
        Assert.Equal(2, HR.EMPInfoList.GetEMPInfoList().Count)
        Assert.Equal("Словарь", PS.VOCAs.GetVOCAs().Single(Function(v) v.VocaItem = "Vocabulary").Translation2)
        Assert.True(File.Exists(SatResourceProxy.VocabularyFileName("VI")))
    End Sub

    ''' <summary>
    ''' Each built-in tile Id must open a part whose type name is the second value.
    ''' </summary>
    <Theory>
    <InlineData("SYS:Language", "LanguageUC")>
    <InlineData("SYS:Skin", "SkinUC")>
    <InlineData("SYS:IMAGE", "ImageViewUC")>
    <InlineData("SYS:Workflow", "WFTQUC")>
    <InlineData("SYS:Forms", "FORMQUC")>
    Public Sub Home_tile_command_opens_its_part(pTile As String, pPart As String)
        ' Single fails if the built-in tiles have none or several with this Id.
        Dim _ti = Apps.APPS_Model.GetBuiltInApps_TileInfos().Single(Function(t) t.Id = pTile)
        Assert.Equal(pPart, Open(_ti.MyArgs).GetType().Name)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The host and its parts are disposed before the folder is deleted.
        _host.Dispose()
        Try
            Directory.Delete(_folder, True)
        Catch ex As IOException
        End Try
    End Sub
End Class
