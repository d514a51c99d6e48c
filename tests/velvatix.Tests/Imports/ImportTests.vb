Imports System.IO
Imports DevExpress.XtraBars.Docking2010.Views.WindowsUI
Imports FlexCel.Core
Imports FlexCel.XlsAdapter
Imports velvatix.BO
Imports velvatix.Helper
Imports velvatix.UI

Namespace ImportParts

    ''' <summary>A host that keeps the alerts a part raises.</summary>
    Public Class AlertHost
        Implements IContainerHost
        ''' <summary>
        ''' LaunchCmd with arguments and Alert both append here, in call order, so Last() is the
        ''' latest launch or alert. Tile launches and part closes are ignored, and FindPart always
        ''' returns Nothing.
        ''' </summary>
        Public ReadOnly Alerts As New List(Of velvatixCmdArgs)
        Public Sub LaunchCmd(pActivator As BaseTile) Implements IContainerHost.LaunchCmd
        End Sub
        Public Sub LaunchCmd(CmdArgs As velvatixCmdArgs, Optional FormClosingHandler As FormClosingEventHandler = Nothing) Implements IContainerHost.LaunchCmd
            Alerts.Add(CmdArgs)
        End Sub
        Public Sub Alert(Args As velvatixCmdArgs) Implements IContainerHost.Alert
            Alerts.Add(Args)
        End Sub
        Public Sub PartClose(part As IContentContainer) Implements IContainerHost.PartClose
        End Sub
        Public Function FindPart(CmdArgs As velvatixCmdArgs) As UCBase Implements IContainerHost.FindPart
            Return Nothing
        End Function
    End Class

    ''' <summary>Import parts (TIUC, ADHI, WOI), their URL commands and the rules under them, on a fresh data folder.</summary>
    <Collection("store")>
    Public Class ImportTests
        Implements IDisposable

        ''' <summary>
        ''' A separate temp folder per test instance, as in the command tests.
        ''' </summary>
        Private ReadOnly _folder As String = Path.Combine(Path.GetTempPath(), "vimp_" & Guid.NewGuid().ToString("N"))
        Private ReadOnly _host As New AlertHost

        ''' <summary>
        ''' The data and user folders point at the temp folder first; then EMP is seeded with E1 and
        ''' E2.
        ''' </summary>
        Public Sub New()
            StoreSettings.DataFolder = Path.Combine(_folder, "data")
            FileRepository.UserDataFolder = Path.Combine(_folder, "user")
            Directory.CreateDirectory(_folder)
            Table("EMP", "EmplCode,FirstName", "E1|Anna", "E2|Ben")
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Try
                Directory.Delete(_folder, True)
            Catch ex As IOException
            End Try
        End Sub

        Private Shared Sub Table(pName As String, pColumns As String, ParamArray pRows As String())
            Dim _t As New DataTable(pName)
            For Each _c In pColumns.Split(","c)
                _t.Columns.Add(_c)
            Next
            For Each _r In pRows
                _t.Rows.Add(_r.Split("|"c))
            Next
            DataStore.Save(_t)
            RefDataImporter.InvalidateCache("velvatix.BO.HR.EMPInfo")
        End Sub

        Private Shared Function Rows(pTable As String) As List(Of DataRow)
            Return DataStore.Load(pTable).Rows.Cast(Of DataRow).ToList()
        End Function

        ''' <summary>A workbook whose mapping ranges are columns drawn with their caption: "group.Field" in row 1, values from row 2 down.</summary>
        Private Function Workbook(pName As String, ParamArray pColumns As Object()()) As String
            ' Example: {"A.Code", "x", Nothing, "z"} puts the caption in A1, "x" in A2, nothing in
            ' A3 and "z" in A4, and MAP.A.Code spans A1:A4.
            Dim _xls As New XlsFile(True)
            For _c = 0 To pColumns.Length - 1
                Dim _col = pColumns(_c)
                _xls.SetCellValue(1, _c + 1, _col(0))
                For _r = 1 To _col.Length - 1
                    ' Nothing leaves the cell empty, which makes a blank row inside the mapped
                    ' range.
                    If _col(_r) IsNot Nothing Then _xls.SetCellValue(_r + 1, _c + 1, _col(_r))
                Next
                _xls.SetNamedRange(New TXlsNamedRange("MAP." & CStr(_col(0)), 1, 1, _c + 1, _col.Length, _c + 1))
            Next
            ' The file is saved inside the test folder so that Dispose removes it.
            Dim _file = Path.Combine(_folder, pName)
            _xls.Save(_file)
            Return _file
        End Function

        ''' <summary>Answers the next message box (Confirm) with OK.</summary>
        Private Shared Sub OkNextMessageBox()
            ' The handler is registered before the action that shows the box. It matches the form
            ' by its type name and closes the box with OK.
            FormsHost.WhenShown(Of Form)(Sub(f) f.DialogResult = DialogResult.OK, Function(f) f.GetType.Name = "MessageBoxForm")
        End Sub


        ''' <summary>Picks the file in the AskDataSource dialog the Import action opens.</summary>
        Private Shared Sub PickFileNextDialog(pFile As String)
            ' Sets the dialog's file name and closes it with OK, as if the user had chosen that
            ' file. It must be registered before LaunchAction("Import").
            FormsHost.WhenShown(Of AskDataSource)(Sub(d)
                                            d._fileName = pFile
                                            d.DialogResult = DialogResult.OK
                                        End Sub)
        End Sub

        Private Function Shown(Of T As UCBase)(pPart As T) As T
            ' shown in a window as the shell shows a part
            pPart.WireUpTo(_host)
            Dim _frm As New Form
            _frm.Controls.Add(pPart)
            _frm.Show()
            Application.DoEvents()
            Return pPart
        End Function

        ''' <summary>What the part's grid shows.</summary>
        Private Shared Function GridData(pPart As Control) As Object
            ' Depth-first search through child controls that returns the first GridControl's
            ' DataSource, or Nothing when the part has no grid.
            For Each _c As Control In pPart.Controls
                If TypeOf _c Is DevExpress.XtraGrid.GridControl Then Return CType(_c, DevExpress.XtraGrid.GridControl).DataSource
                Dim _d = GridData(_c)
                If _d IsNot Nothing Then Return _d
            Next
            Return Nothing
        End Function

        <Fact>
        Public Sub ExcelReader_ReadsTheMappingRangesOfADataGroup()
            ' Group A has the fields Code and Qty, with rows 2 ("x", 1.0), 3 (blank) and 4 ("z",
            ' 3.0). Group B has one field.
            Dim _file = Workbook("groups.xlsx", New Object() {"A.Code", "x", Nothing, "z"}, New Object() {"A.Qty", 1.0, Nothing, 3.0}, New Object() {"B.Name", "other"})
            Dim _rd As New ExcelReader(_file)
            Assert.Equal({"A", "B"}, _rd.GetMapDataGroup.Select(Function(g) CStr(g.Code)).ToArray())
            Assert.Equal({"Code", "Qty"}, _rd.GetMapFields("A").ToArray())
            ' "a" finds group A. The blank row 3 is dropped, so row index 1 is the one with Qty
            ' 3.0.
            Dim _dt = _rd.ReadMappingRanges("a")
            ' the caption row is no data row
            Assert.Equal({"x", "z"}, _dt.Rows.Cast(Of DataRow).Select(Function(r) CStr(r("Code"))).ToArray())
            Assert.Equal(3.0, CDbl(_dt.Rows(1)("Qty")))
        End Sub

        <Fact>
        Public Sub RefDataImporter_InsertOnlyRefusesStoredKeysUpdateOnlyRefusesNewOnes()
            Dim _dt As New DataTable
            _dt.Columns.Add("EmplCode") : _dt.Columns.Add("FirstName")
            _dt.Rows.Add("E1", "Annie") : _dt.Rows.Add("E3", "Cleo")
            ' With _update = False only new keys are written. E1 is already stored and is refused,
            ' while E3 is inserted.
            Dim _imp As New RefDataImporter("velvatix.BO.HR.EMPInfo") With {._update = False}
            Dim _lst = _imp.ReadDataTable(_dt)
            ' TransferIn returns 1, the number written. Afterwards the list is expected to hold
            ' only the refused E1, whose stored name stays unchanged.
            Assert.Equal(1, _imp.TransferIn(_lst))
            Assert.Equal("E1", CType(_lst.Single(), BO.HR.EMPInfo).EmplCode)
            Assert.Equal({"E1:Anna", "E2:Ben", "E3:Cleo"}, Rows("EMP").Select(Function(r) r("EmplCode") & ":" & r("FirstName")).ToArray())
            _imp = New RefDataImporter("velvatix.BO.HR.EMPInfo") With {._insert = False}
            _dt.Rows.Add("E4", "Dan")
            ' Mode "u" updates only stored keys. E1 and E3 are updated, giving a count of 2, and
            ' the new E4 is refused.
            Assert.Equal(2, RefDataImporter.Import("velvatix.BO.HR.EMPInfo", _dt, New Dictionary(Of String, String) From {{"mode", "u"}}))
            Assert.Equal({"E1:Annie", "E2:Ben", "E3:Cleo"}, Rows("EMP").Select(Function(r) r("EmplCode") & ":" & r("FirstName")).ToArray())
            ' a user table by its key column
            Dim _ut As New DataTable
            _ut.Columns.Add("K") : _ut.Columns.Add("V")
            _ut.Rows.Add("a", "1") : _ut.Rows.Add("b", "2")
            ' A user table posts by the key column named in "key". The first import inserts a and
            ' b; the second updates a from 1 to 9, and both runs count 2.
            Assert.Equal(2, RefDataImporter.Import("UT1", _ut, New Dictionary(Of String, String) From {{"key", "K"}}))
            _ut.Rows(0)("V") = "9"
            Assert.Equal(2, RefDataImporter.Import("UT1", _ut, New Dictionary(Of String, String) From {{"key", "K"}}))
            Assert.Equal({"a9", "b2"}, Rows("UT1").Select(Function(r) r("K") & r("V")).ToArray())
        End Sub

        <Fact>
        Public Sub RefDataImporter_UpdateKeepsTheColumnsTheSourceLacksAndWritesNoReadOnlyProperty()
            ' The stored row has a UserCode that the source table lacks.
            Table("EMP", "EmplCode,FirstName,UserCode", "E1|Anna|ANNA")
            Dim _dt As New DataTable
            _dt.Columns.Add("EmplCode") : _dt.Columns.Add("FirstName")
            _dt.Rows.Add("E1", "Annie")
            ' After the update, UserCode keeps its stored value, and no Code or Description column
            ' appears in EMP.
            Assert.Equal(1, RefDataImporter.Import("velvatix.BO.HR.EMPInfo", _dt, Nothing))
            Assert.Equal({"Annie:ANNA"}, Rows("EMP").Select(Function(r) r("FirstName") & ":" & r("UserCode")).ToArray())
            Assert.False(DataStore.Load("EMP").Columns.Contains("Code") OrElse DataStore.Load("EMP").Columns.Contains("Description"))
        End Sub

        <Fact>
        Public Sub TransferInUC_ImportsAnExcelFileNumbersTheKeysAndPostsToTheStore()
            ' Both rows have an empty EmplCode cell, so both keys are numbered by the part.
            Dim _file = Workbook("emp.xlsx", New Object() {"EmplCode", Nothing, Nothing}, New Object() {"FirstName", "Cleo", "Dan"})
            ' the vocabulary seeded as at the program's first start, in English
            SatResourceProxy.CurrentLanguage = "EN"
            PS.VOCAs.InvalidateCache()
            PS.VOCAs.GetVOCAs()
            ' Keys are numbered from _start and step by _seed, so the two rows get 100 and 105.
            Dim _uc = Shown(New TransferInUC(New velvatixCmdArgs With {._ID = "velvatix.BO.HR.EMPInfo", ._RelatedData = Nothing}) With {._autoIndexColumn = "EmplCode", ._mode = "i", ._start = 100, ._seed = 5})
            PickFileNextDialog(_file)
            _uc.LaunchAction("Import")
            ' The grid holds a list of objects, and EmplCode is read late-bound.
            Dim _grid = CType(GridData(_uc), List(Of Object))
            Assert.Equal({"100", "105"}, _grid.Select(Function(o) CStr(o.EmplCode)).ToArray())
            ' Post asks for confirmation first, so the OK answer is registered before it.
            OkNextMessageBox()
            _uc.LaunchAction("Post")
            ' The stored E1 and E2 stay, and 100 and 105 are appended.
            Assert.Equal({"E1", "E2", "100", "105"}, Rows("EMP").Select(Function(r) CStr(r("EmplCode"))).ToArray())
            Assert.Contains(_host.Alerts, Function(a) a._AlertText = "2 record(s) transferred in velvatix.BO.HR.EMPInfo")
        End Sub

        <Fact>
        Public Sub TransferInUC_NumbersTheClipboardRowsWithoutAKeyAndKeepsTheOthers()
            Dim _clip As New DataTable
            _clip.Columns.Add("EmplCode") : _clip.Columns.Add("FirstName")
            _clip.Rows.Add("", "Cleo") : _clip.Rows.Add("E2", "Ben")
            ' With _seed 1 only the row without a key is numbered, getting 100, while E2 keeps its
            ' own key.
            Dim _uc = Shown(New TransferInUC(New velvatixCmdArgs With {._ID = "velvatix.BO.HR.EMPInfo", ._RelatedData = Nothing}) With {._autoIndexColumn = "EmplCode", ._start = 100, ._seed = 1})
            FormsHost.WhenShown(Of AskDataSource)(Sub(d)
                                            d._dt = _clip
                                            d.DialogResult = DialogResult.OK
                                        End Sub)
            _uc.LaunchAction("Import")
            Assert.Equal({"100", "E2"}, CType(GridData(_uc), List(Of Object)).Select(Function(o) CStr(o.EmplCode)).ToArray())
        End Sub

        <Fact>
        Public Sub TransferInUC_PreviewOnlyShowsAndDoesNotPost()
            Dim _dt As New DataTable
            _dt.Columns.Add("EmplCode") : _dt.Columns.Add("FirstName")
            _dt.Rows.Add("E9", "Eve")
            ' Rows passed in _bo show in the grid when the part opens, without an import.
            Dim _uc = Shown(New TransferInUC(New velvatixCmdArgs With {._ID = "velvatix.BO.HR.EMPInfo", ._bo = _dt, ._RelatedData = Nothing}))
            Assert.Equal(1, CType(GridData(_uc), List(Of Object)).Count)
            ' With preview=Y, Post writes nothing, so EMP keeps its 2 seeded rows.
            Dim _prev = Shown(New TransferInUC(New velvatixCmdArgs("TIUC?preview=Y") With {._ID = "velvatix.BO.HR.EMPInfo", ._bo = _dt}))
            _prev.LaunchAction("Post")
            Assert.Equal(2, Rows("EMP").Count)
        End Sub

        <Fact>
        Public Sub TransferInUC_UserTableFromExcelOrTheClipboardPostsByItsKeyColumn()
            ' UT3 starts with a stored row a = 1.
            Table("UT3", "K,V", "a|1")
            Dim _clip As New DataTable
            _clip.Columns.Add("K") : _clip.Columns.Add("V")
            _clip.Rows.Add("a", "7") : _clip.Rows.Add("b", "8")
            Dim _uc = Shown(New TransferInUC(New velvatixCmdArgs("TIUC?key=K") With {._ID = "UT3"}))
            ' an Excel file's rows show as the clipboard's do
            PickFileNextDialog(Workbook("ut3.xlsx", New Object() {"K", "c"}, New Object() {"V", "9"}))
            _uc.LaunchAction("Import")
            Assert.Equal(1, CType(GridData(_uc), List(Of Object)).Count)
            FormsHost.WhenShown(Of AskDataSource)(Sub(d)
                                            d._dt = _clip
                                            d.DialogResult = DialogResult.OK
                                        End Sub)
            ' The clipboard import replaces the grid rows instead of adding to them: 2 rows, not
            ' 3. Row c is therefore never posted, and a changes from 1 to 7.
            _uc.LaunchAction("Import")
            Assert.Equal(2, CType(GridData(_uc), List(Of Object)).Count)
            OkNextMessageBox()
            _uc.LaunchAction("Post")
            Assert.Equal({"a7", "b8"}, Rows("UT3").Select(Function(r) r("K") & r("V")).ToArray())
        End Sub

        Private Function AdvanceBook() As String
            ' Group H holds two advances numbered 0, one for E1 and one for the unknown employee
            ' ZZ. Group L holds one expense line of 50.
            Return Workbook("adv.xlsx", New Object() {"H.AdvNo", 0.0, 0.0}, New Object() {"H.EmplCode", "E1", "ZZ"}, New Object() {"H.AdvDate", New Date(2025, 3, 1), New Date(2025, 3, 2)},
                            New Object() {"H.TxnAmount", 50.0, 20.0}, New Object() {"L.ExpDoc", "R-1"}, New Object() {"L.Amount", 50.0})
        End Function

        <Fact>
        Public Sub ADH_MarksInvalidAdvancesAndPostsTheValidOnesWithNumbers()
            Dim _lst = BO.HR.ADH.ImportFromExcelFile(AdvanceBook())
            ' The second advance is invalid, and PostRevision posts only the valid one, numbering
            ' it 1.
            Assert.Equal({True, False}, _lst.Select(Function(a) a.IsValid).ToArray())
            Assert.Contains("Unknown employee 'ZZ'", _lst(1).BrokenRules)
            Assert.Equal({"1"}, _lst.PostRevision(False).ToArray())
            ' The posted advance is read back from the store with its assigned number.
            Assert.Equal({"1"}, BO.HR.ADH.ImportFromDataTable(DataStore.Load("ADH"), Nothing).Select(Function(a) CStr(a.AdvNo)).ToArray())
            Assert.Equal("R-1", Rows("ADHLine").Single()("ExpDoc"))
        End Sub

        <Fact>
        Public Sub ADHIUC_ImportsShowsMarkedAndPostsWithALinkAlert()
            ' The factory builds the advance import part from the "ADHI" shortcut.
            Dim _uc = Shown(CType(UCPartFactory.GetPart(New velvatixCmdArgs("ADHI")), UI.HR.ADHIUC))
            Dim _file = AdvanceBook()
            PickFileNextDialog(_file)
            _uc.LaunchAction("Import")
            ' Both advances are listed, the invalid one included.
            Assert.Equal(2, _uc._ADHList.Count)
            Dim _marked As Integer = -1
            FormsHost.WhenShown(Of PreviewDataTable)(Sub(f)
                                               _marked = f.Controls.Count
                                               f.Close()
                                           End Sub)
            _uc.LaunchAction("ShowMarked")
            Assert.NotEqual(-1, _marked)
            ' Post writes only the valid advance and raises an alert linking to ADH?ADV_NO=1.
            _uc.LaunchAction("Post")
            Assert.Single(Rows("ADH"))
            Assert.Contains(_host.Alerts, Function(a) a.ToUrlCommandString(False).Contains("ADH?ADV_NO=1"))
            ' no LEX setting: the posted file is moved into the backup folder as a dated copy
            Assert.False(File.Exists(_file))
            Assert.NotEmpty(Directory.GetFiles(FileRepository.GetBackupFolder(), "adv.xlsx_*"))
        End Sub

        ''' <summary>
        ''' Builds only the master table, so the set has no detail rows.
        ''' </summary>
        Private Shared Function WorkOrders(ParamArray pRows As String()) As MasterDetailSet
            Dim _m As New DataTable
            _m.Columns.Add("WoNum") : _m.Columns.Add("Descriptn")
            For Each _r In pRows
                _m.Rows.Add(_r.Split("|"c))
            Next
            Return New MasterDetailSet With {._master = _m}
        End Function

        <Fact>
        Public Sub WOIUC_InsertsNewOrdersThenModeUUpdatesStoredOnes()
            ' The second order has an empty description and is expected to be invalid.
            Dim _uc = Shown(New UI.EAM.WOIUC(New velvatixCmdArgs With {._bo = WorkOrders("0|Pump", "0|")}))
            _uc.RefreshUCPart()
            Assert.Equal({True, False}, _uc._WOList.Select(Function(w) w.IsValid).ToArray())
            _uc.LaunchAction("Post")
            Assert.Equal({"1:Pump"}, Rows("WO").Select(Function(r) r("WoNum") & ":" & r("Descriptn")).ToArray())
            Assert.Contains(_host.Alerts, Function(a) a.ToUrlCommandString(False).Contains("WORQ"))
            ' Mode "U" updates order 1. Order 7 is not stored, so it is invalid and not posted.
            Dim _upd = BO.EAM.WO.ImportFromDataTable(WorkOrders("1|Pump 2", "7|Fan"), "U")
            Assert.Equal({True, False}, _upd.Select(Function(w) w.IsValid).ToArray())
            _upd.PostRevision(False)
            Assert.Equal({"1:Pump 2"}, Rows("WO").Select(Function(r) r("WoNum") & ":" & r("Descriptn")).ToArray())
        End Sub

        <Fact>
        Public Sub WO_AutomaticNumbersSkipTheBatchsExplicitNumbers()
            ' The explicit number 1 is taken, so the automatic row gets 2. PostRevision returns
            ' numbers in input order, giving "2" then "1".
            Assert.Equal({"2", "1"}, BO.EAM.WO.ImportFromDataTable(WorkOrders("0|Pump", "1|Fan"), "I").PostRevision(False).ToArray())
            Assert.Equal({"2:Pump", "1:Fan"}, Rows("WO").Select(Function(r) r("WoNum") & ":" & r("Descriptn")).ToArray())
        End Sub

        <Fact>
        Public Sub WO_ModeUStartsFromTheStoredOrderAndKeepsItsLinesWhenTheFileBringsNone()
            ' The stored order 4 has a Location and two lines, and the update brings neither.
            Table("WO", "WoNum,Descriptn,Location", "4|Pump|Hall")
            Table("WOLine", "WoNum,Task", "4|Check", "4|Oil")
            BO.EAM.WO.ImportFromDataTable(WorkOrders("4|Pump 2"), "U").PostRevision(False)
            Assert.Equal({"Pump 2:Hall"}, Rows("WO").Select(Function(r) r("Descriptn") & ":" & r("Location")).ToArray())
            ' Location is kept, and both stored lines survive because the set has no detail table.
            Assert.Equal(2, Rows("WOLine").Count)
        End Sub

        <Fact>
        Public Sub WOIUC_TakesTheCommandsModeAndZViewPreviewsMasterThenDetail()
            Dim _set = WorkOrders("3|Pump")
            _set._detail = New DataTable
            _set._detail.Columns.Add("WoNum") : _set._detail.Columns.Add("Task")
            _set._detail.Rows.Add("3", "Check")
            ' The part takes mode U from the command, so order 3, which is not stored, gets the
            ' broken rule.
            Dim _uc = Shown(CType(UCPartFactory.GetPart(New velvatixCmdArgs("WOI?mode=U") With {._bo = _set}), UI.EAM.WOIUC))
            _uc.RefreshUCPart()
            Assert.Equal("Work order 3 is not stored", _uc._WOList.Single().BrokenRules)
            Dim _seen As New List(Of String)
            ' ZView shows two PreviewDataTable windows, so two handlers are registered; each
            ' records the title and closes its window.
            For _i = 1 To 2
                FormsHost.WhenShown(Of PreviewDataTable)(Sub(f)
                                                   _seen.Add(f.Text)
                                                   f.Close()
                                               End Sub, Function(f) _seen.Count < 2)
            Next
            _uc.LaunchAction("ZView")
            Assert.Equal(2, _seen.Count)
        End Sub

        <Fact>
        Public Sub UrlCommands_WoiAndAdhiPostSilentlyAndAlert()
            Dim _uc = Shown(New UI.EAM.WOIUC(New velvatixCmdArgs))
            ' Both rows have number 0 and are posted with automatic numbers, giving 2 WO rows.
            _uc.RunURLCommand(New velvatixCmdArgs("woi?show=N") With {._bo = WorkOrders("0|Pump", "0|Belt")})
            Assert.Equal(2, Rows("WO").Count)
            Assert.Contains(_host.Alerts, Function(a) a.ToUrlCommandString(False).Contains("WOR"))
            Dim _m As New DataTable
            _m.Columns.Add("EmplCode") : _m.Columns.Add("AdvDate") : _m.Columns.Add("TxnAmount")
            _m.Rows.Add("E2", "2025-03-01", "10")
            ' The same part also runs the advance import silently and posts E2's advance.
            _uc.RunURLCommand(New velvatixCmdArgs("ADHI?show=N") With {._bo = New MasterDetailSet With {._master = _m}})
            Assert.Single(Rows("ADH"))
        End Sub

    End Class

End Namespace

