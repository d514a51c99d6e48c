Imports System.IO
Imports velvatix.BO
Imports velvatix.Helper
Imports velvatix.UI

Namespace ImportParts

    ''' <summary>The import URL commands UCBase runs silently (import/transferin, poi/soi/prhi/rqhi, mi, EPI, prhj) and the rules under them.</summary>
    <Collection("store")>
    Public Class ImportCommandTests
        Implements IDisposable

        ''' <summary>
        ''' A GUID in "N" format makes a separate temp folder for each test instance, so one test's
        ''' stored tables never reach another.
        ''' </summary>
        Private ReadOnly _folder As String = Path.Combine(Path.GetTempPath(), "vimc_" & Guid.NewGuid().ToString("N"))
        ''' <summary>
        ''' Collects every alert and launched command the part raises. The assertions below search
        ''' this list.
        ''' </summary>
        Private ReadOnly _host As New AlertHost
        ''' <summary>
        ''' One work-order import part, wired to the host, serves as the runner for every URL
        ''' command in these tests.
        ''' </summary>
        Private ReadOnly _part As UI.EAM.WOIUC

        ''' <summary>
        ''' The data and user folders must be pointed at the temp folder before anything is saved.
        ''' EMP is seeded with E1, and the EMPInfo importer cache is dropped so that the importer
        ''' reads this seed.
        ''' </summary>
        Public Sub New()
            StoreSettings.DataFolder = Path.Combine(_folder, "data")
            FileRepository.UserDataFolder = Path.Combine(_folder, "user")
            Directory.CreateDirectory(_folder)
            DataStore.Save(Table("EMP", "EmplCode,FirstName", "E1|Anna"))
            RefDataImporter.InvalidateCache("velvatix.BO.HR.EMPInfo")
            ' The part gets empty command arguments; each test hands it a command through
            ' RunURLCommand.
            _part = New UI.EAM.WOIUC(New velvatixCmdArgs)
            _part.WireUpTo(_host)
        End Sub

        ''' <summary>
        ''' The part is disposed before the folder is deleted. An IOException from a file still in
        ''' use is swallowed, so the folder is left behind instead of the test failing.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            _part.Dispose()
            Try
                Directory.Delete(_folder, True)
            Catch ex As IOException
            End Try
        End Sub

        ''' <summary>
        ''' Columns are comma-separated and each row is pipe-separated, with every value stored as a
        ''' string. Split keeps empty fields, so "0||x" gives three values with an empty middle one.
        ''' </summary>
        Private Shared Function Table(pName As String, pColumns As String, ParamArray pRows As String()) As DataTable
            Dim _t As New DataTable(pName)
            For Each _c In pColumns.Split(","c)
                _t.Columns.Add(_c)
            Next
            For Each _r In pRows
                _t.Rows.Add(_r.Split("|"c))
            Next
            Return _t
        End Function

        ''' <summary>
        ''' Reads the stored table back and returns one column as strings. Convert.ToString turns
        ''' DBNull into an empty string.
        ''' </summary>
        Private Shared Function Column(pTable As String, pColumn As String) As String()
            Return DataStore.Load(pTable).Rows.Cast(Of DataRow)().Select(Function(r) Convert.ToString(r(pColumn))).ToArray()
        End Function

        ''' <summary>
        ''' The alert text and the alert's URL command are searched together, so a test can match
        ''' either a message or a link such as "POH?ORDER_NO=1".
        ''' </summary>
        Private Function Alerted(pText As String) As Boolean
            Return _host.Alerts.Any(Function(a) (a._AlertText & a.ToUrlCommandString(False)).Contains(pText))
        End Function

        <Fact>
        Public Sub Import_PostsTheTableSilentlyAndLogsTheRunOfAnAuditedCommand()
            ' An AUDIT row marks the command type as audited, which is why exactly one ALOG row is
            ' expected after the run.
            DataStore.Save(Table("AUDIT", "ObjType,Audit", "velvatix.BO.CMD|Y"))
            ' With show=N the rows in _bo are posted without opening a part. E2 is appended to the
            ' seeded E1.
            _part.RunURLCommand(New velvatixCmdArgs("import?id=velvatix.BO.HR.EMPInfo&show=N") With {._bo = Table("X", "EmplCode,FirstName", "E2|Ben")})
            Assert.Equal({"E1", "E2"}, Column("EMP", "EmplCode"))
            Assert.Single(Column("ALOG", "Text"))
            Assert.True(Alerted("1 records of type velvatix.BO.HR.EMPInfo has been imported"))
            ' a part built without arguments posts and reports the same way
            Using _img As New UI.Apps.ImageViewUC(Nothing)
                _img.WireUpTo(_host)
                ' The second run uses a part built with Nothing for its arguments. It still
                ' appends E3 and raises its own "has been imported" alert, so two such alerts are
                ' counted.
                _img.RunURLCommand(New velvatixCmdArgs("import?id=velvatix.BO.HR.EMPInfo&show=N") With {._bo = Table("X", "EmplCode,FirstName", "E3|Cy")})
            End Using
            Assert.Equal({"E1", "E2", "E3"}, Column("EMP", "EmplCode"))
            Assert.Equal(2, _host.Alerts.Where(Function(a) a._AlertText.Contains("has been imported")).Count())
            ' without show=N the rows open in the transfer-in part, titled by the user table's description
            _part.RunURLCommand(New velvatixCmdArgs("transferin?id=PRICE&key=ItemCode") With {._bo = Table("X", "ItemCode,Price", "A1|3")})
            Dim _open = _host.Alerts.Last()
            Assert.Equal("TIUC", _open.ShortCut)
            ' TBD is saved only after the launch. The title "TransferIn:Price list" shows that the
            ' description is looked up when the TransferInUC is built from the launched arguments.
            DataStore.Save(Table("TBD", "Code,Descriptn", "PRICE|Price list"))
            Assert.Equal("TransferIn:Price list", New TransferInUC(_open).PartTitle)
        End Sub

        <Fact>
        Public Sub Poi_PostsValidOrdersWithNumbersAndOpensThePartForInvalidOnes()
            ' Header and line both carry OrderNo 0, and posting is expected to number both as
            ' order 1.
            Dim _set As New MasterDetailSet With {._master = Table("H", "OrderNo,SuppCode,OrderDate", "0|S1|2026-12-01"), ._detail = Table("D", "OrderNo,ItemCode", "0|A1")}
            _part.RunURLCommand(New velvatixCmdArgs("poi?show=N") With {._bo = _set})
            Assert.Equal({"1"}, Column("POH", "OrderNo"))
            Assert.Equal({"1"}, Column("POHLine", "OrderNo"))
            Assert.True(Alerted("POH?ORDER_NO=1"))
            ' An empty SuppCode makes the order invalid. Instead of posting, the command is
            ' expected to open the POI part.
            _set._master = Table("H", "OrderNo,SuppCode,OrderDate", "0||2026-12-01")
            _part.RunURLCommand(New velvatixCmdArgs("poi?show=N") With {._bo = _set})
            Assert.Equal("POI", _host.Alerts.Last().ShortCut)
            ' BrokenRules is a semicolon-separated list, and here it holds exactly one rule.
            Assert.Equal({"SuppCode is empty"}, BO.PO.POH.ImportFromDataTable(_set._master, Nothing).Single().BrokenRules.Split(";"c))
        End Sub

        <Fact>
        Public Sub Woi_TakesTheModeOfTheCommandAndAGadgetsTable()
            DataStore.Save(Table("WO", "WoNum,Descriptn", "1|Pump"))
            ' mode=U updates the stored order 1 instead of inserting a new one, and the alert
            ' links to WORQ.
            _part.RunURLCommand(New velvatixCmdArgs("woi?mode=U&show=N") With {._bo = Table("R", "WoNum,Descriptn", "1|Pump and seal")})
            Assert.Equal({"Pump and seal"}, Column("WO", "Descriptn"))
            Assert.True(Alerted("WORQ?ORDER_NO=1"))
        End Sub

        <Fact>
        Public Sub Journals_AreCheckedHeldAndAHeldBatchPostsRough()
            ' Journal 1 has three lines: 50 + 25 - 75 = 0. Two of them use account 1000, and the
            ' import is expected to give 2 lines, so those two lines end up as one.
            Dim _lines = Table("J", "JNo,TxnDate,Ledger,AccntCode,Amount", "1|2026-12-01|gl|1000|50", "1|2026-12-01|gl|1000|25", "1|2026-12-01|gl|2000|-75")
            Dim _ji = BO.LA.JI.Import(_lines, True)
            Assert.True(_ji.IsValid)
            ' The ledger is given as "gl" and read back as "GL".
            Assert.Equal("GL", _ji.LDG)
            Assert.Equal(2, _ji(0).Lines.Count)
            ' Changing -75 to -70 leaves the lines off by 5 (50 + 25 - 70), and that import is
            ' expected to be invalid.
            _lines.Rows(2)("Amount") = "-70"
            Assert.False(BO.LA.JI.Import(_lines, False).IsValid)
            Assert.Equal(1, _ji.Hold())
            ' Hold reports 1, and the prhj command then posts held batch 1, which sets status R
            ' and writes the two account lines.
            _part.RunURLCommand(New velvatixCmdArgs("prhj?1"))
            Assert.Equal({"R"}, Column("J", "Status"))
            Assert.Equal({"1000", "2000"}, Column("JLine", "AccntCode"))
            Assert.True(Alerted("Held journal 2 has been posted"))
        End Sub

        <Fact>
        Public Sub Mi_PostsTheMovementsInABatchAndEpiThePayroll()
            ' Both movement rows go into one batch, numbered 1, with a header row in M and one
            ' MLine row per movement.
            _part.RunURLCommand(New velvatixCmdArgs("mi?show=N") With {._bo = Table("M", "TxnDate,ItemCode,Qty", "2026-12-01|A1|5", "2026-12-01|A2|-2")})
            Assert.Equal({"1"}, Column("M", "BatchNo"))
            Assert.Equal({"A1", "A2"}, Column("MLine", "ItemCode"))
            Assert.True(Alerted("MQ?BATCH_NO=1"))
            ' E9 is not in EMP, so only E1's payroll row is posted and the alert counts 1 record.
            _part.RunURLCommand(New velvatixCmdArgs("EPI?show=N") With {._bo = Table("P", "EmplCode,Period,PayItem,Amount", "E1|2026-12|BASIC|900", "E9|2026-12|BASIC|1")})
            Assert.Equal({"E1"}, Column("EPR", "EmplCode"))
            Assert.True(Alerted("1 payroll record(s) posted"))
        End Sub

        <Fact>
        Public Sub Post_RunsTheTypesBeforePostingCommandThenStops()
            ' A BeforePosting command is registered for ADH with CmdText "Update" and no template.
            ' Post runs it, gets two alerts and stops, so no ADH row is written.
            DataStore.Save(Table("CMD", "CmdId,CmdContext,CallingPoint,CmdText,CmdSequence,Descriptn,Status", "C1|velvatix.BO.HR.ADH|BeforePosting|Update|1|Check advances|0"))
            Dim _uc As New UI.HR.ADHIUC(New velvatixCmdArgs With {._bo = New MasterDetailSet With {._master = Table("H", "EmplCode,AdvDate,TxnAmount", "E1|2026-12-01|10")}})
            _uc.WireUpTo(_host)
            ' The part loads its master-detail set from the arguments before Post runs.
            _uc.RefreshUCPart()
            _uc.LaunchAction("Post")
            Assert.True(Alerted("Template is required for command Check advances"))
            Assert.True(Alerted("Not implemented command for this action"))
            Assert.Empty(Column("ADH", "AdvNo"))
        End Sub

        <Fact>
        Public Sub CommandMail_GoesToTheMailCommandItsArgumentsName()
            ' Mail is written as .eml files into this pickup folder, where the test reads it back.
            StoreSettings.MailPickupFolder = Path.Combine(_folder, "mail")
            Dim _mcd = Mail.MCD.NewMCD("NOTE")
            ' "{Batch}" is a placeholder that SendMail_DataTable fills from its dictionary.
            _mcd.Descriptn = "Imported {Batch}"
            _mcd.Save()
            Dim _info As New CMDInfo With {.CmdId = "C1", .CmdText = "Update?mail=NOTE&receipient=ann@example.com"}
            ' A CmdText with no mail argument sends nothing, and SendMail returns an empty string.
            Assert.Equal(String.Empty, New CMDInfo With {.CmdText = "Update"}.SendMail(Nothing, Nothing))
            _info.SendMail_DataTable(New Dictionary(Of String, String) From {{"Batch", "7"}}, Table("T", "Code", "A1"))
            ' Single() also checks that exactly one message was written.
            Dim _eml = File.ReadAllText(Directory.GetFiles(StoreSettings.MailPickupFolder, "*.eml").Single())
            Assert.Contains("ann@example.com", _eml)
            Assert.Contains("Imported 7", _eml)
        End Sub

    End Class

End Namespace
