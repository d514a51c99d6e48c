Imports System.IO
Imports velvatix.BO
Imports velvatix.Helper
Imports velvatix.UI

Namespace Editors
    ''' <summary>UCSheet's Command picker runs the picked command on the selected rows; Escape takes back the list's edit.</summary>
    <Collection("store")>
    Public Class SheetCommandTests
        Implements IDisposable
        Private ReadOnly _folder As String = Path.Combine(Path.GetTempPath(), "vtest_" & Guid.NewGuid().ToString("N"))
        Private ReadOnly _form As New Form
        Private ReadOnly _host As New velvatix.Tests.FormsHost

        ''' <summary>
        ''' This runs before each test. It uses a fresh store, saves the test employees, and saves a
        ''' CMD table with two picker commands for employee rows.
        ''' </summary>
        Public Sub New()
            StoreSettings.DataFolder = _folder
            TestSheet.SaveEmployees()
            Dim c As New DataTable("CMD")
            ' The column order matters because Rows.Add fills columns by position.
            For Each n In {"CmdId", "CmdContext", "ButtonName", "CmdText", "CmdSequence", "Status", "Descriptn"}
                c.Columns.Add(n)
            Next
            ' CmdContext ties the command to EMPInfo rows. [EmplCode] is replaced by the selected
            ' row's value. C1 and C2 have no ButtonName, unlike the Mail and Pay commands further
            ' down.
            c.Rows.Add("C1", GetType(BO.HR.EMPInfo).FullName, "", "velvatix.bo.LA.NA?id=[EmplCode]", "1", "0", "Account")
            ' The picker indexes used in the tests follow CmdSequence: index 1 is C2, and index 2
            ' is whichever command is added with sequence 5 or 6.
            c.Rows.Add("C2", GetType(BO.HR.EMPInfo).FullName, "", "EMPQ?emp=[EmplCode]", "2", "0", "Colleagues")
            DataStore.Save(c)
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            _form.Dispose()
            If Directory.Exists(_folder) Then Directory.Delete(_folder, True)
        End Sub

        ''' <summary>
        ''' Every sheet opens under the EMPQ shortcut on the shared form and host, showing the given
        ''' list.
        ''' </summary>
        Private Function Open(pList As IQueryWorkSheet) As TestSheet
            Dim part As New TestSheet(New velvatixCmdArgs("EMPQ"), pList)
            part.WireUpTo(_host)
            _form.Controls.Add(part) : _form.Show() : Application.DoEvents()
            Return part
        End Function

        <Fact>
        Public Sub Command_PicksACommand_AndRunsItOnTheSelectedRow()
            Dim part = Open(BO.HR.EMPInfoList.GetEMPInfoList())
            ' Command is expected among the sheet's actions before it is launched.
            Assert.Contains(part.MyContentContainerActions(), Function(a) a.Caption = "Command")
            Dim view = CType(part.Controls.Find("GridControl1", True).OfType(Of DevExpress.XtraGrid.GridControl)().Single().MainView, DevExpress.XtraGrid.Views.Grid.GridView)
            ' This selects the second employee. The command it sends later carries E2, which shows
            ' [EmplCode] was taken from the selected row.
            view.SelectRow(1)
            ' Index 1 picks C2, "EMPQ?emp=[EmplCode]", so the host receives one EMPQ command.
            RunPickedCommand(part, 1)
            Dim sent = _host.Commands.Single()
            Assert.Equal("EMPQ", sent.ShortCut)
            Assert.Equal("E2", sent.GetValueByKey("emp"))
            ' an update whose value holds a P placeholder, without asking the user, sends the row with the value as it is
            Dim c = DataStore.Load("CMD")
            ' C6 has no NeedToAskUser value, so no dialog opens and P1 stays literal text.
            c.Rows.Add("C6", GetType(BO.HR.EMPInfo).FullName, "", "Update?Grade=P1", "6", "0", "Grade")
            DataStore.Save(c)
            ' Index 2 is now C6, after C1 and C2.
            RunPickedCommand(part, 2)
            Assert.Equal("Update", _host.Commands.Last().ShortCut)
            ' The Update command carries a DataTable holding only the selected row, with Grade set
            ' to P1 exactly as written.
            Assert.Equal("P1", CType(_host.Commands.Last().BO, DataTable).Rows.Cast(Of DataRow)().Single()("Grade"))
        End Sub

        ''' <summary>Launches Command and picks the command at pIndex of the picker; pDialog answers the dialog it opens.</summary>
        Private Shared Sub RunPickedCommand(part As TestSheet, pIndex As Integer, Optional pDialog As Action(Of Form) = Nothing)
            ' LaunchAction shows the picker modally and returns only after it closes. The timer's
            ' ticks still fire inside that modal loop, polling every 50 ms for a dialog to answer.
            Dim timer As New Timer With {.Interval = 50}
            AddHandler timer.Tick, Sub()
                                       ' The parameter dialog is checked before the picker. Once
                                       ' the picked command opens it, polling stops and pDialog
                                       ' answers it.
                                       Dim d = Application.OpenForms.OfType(Of CmdParameterDlg)().FirstOrDefault(Function(f) f.Visible)
                                       If d IsNot Nothing Then timer.Stop() : pDialog(d) : Return
                                       Dim s = Application.OpenForms.OfType(Of ValueSelector)().FirstOrDefault(Function(f) f.Visible)
                                       ' No picker is visible yet, so the handler waits for the
                                       ' next tick.
                                       If s Is Nothing Then Return
                                       ' Without pDialog, no later dialog is expected, so polling
                                       ' stops once the picker is answered. With pDialog, polling
                                       ' continues until the parameter dialog appears.
                                       If pDialog Is Nothing Then timer.Stop()
                                       Dim g = s.Controls.Find("GridEX1", True).OfType(Of DevExpress.XtraGrid.GridControl)().First()
                                       Dim v = CType(g.MainView, DevExpress.XtraGrid.Views.Grid.GridView)
                                       ' pIndex is used directly as the row handle in the picker's
                                       ' grid.
                                       v.FocusedRowHandle = pIndex
                                       ' RouteCommand is private. Calling it with "Select" takes
                                       ' the focused row as the pick, just as the picker's own
                                       ' Select does.
                                       s.GetType().GetMethod("RouteCommand", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(s, {"Select"})
                                   End Sub
            timer.Start()
            part.LaunchAction("Command")
            ' This runs only after LaunchAction returns, once every dialog the picked command
            ' opened has closed.
            timer.Dispose()
        End Sub

        <Fact>
        Public Sub CommandThatAsksTheUser_OffersItsOwnParameters_AndAmendsTheRowWithTheAnswer()
            Dim c = DataStore.Load("CMD")
            ' Existing rows get an empty NeedToAskUser value; only C5 is set to True.
            c.Columns.Add("NeedToAskUser")
            c.Rows.Add("C5", GetType(BO.HR.EMPInfo).FullName, "", "Amend?Nationality=P1", "5", "0", "Nationality", "True")
            DataStore.Save(c)
            Dim list = BO.HR.EMPInfoList.GetEMPInfoList()
            Dim part = Open(list)
            ' This selects the second employee only; the first must stay unchanged.
            CType(part.Controls.Find("GridControl1", True).OfType(Of DevExpress.XtraGrid.GridControl)().Single().MainView, DevExpress.XtraGrid.Views.Grid.GridView).SelectRow(1)
            Dim captions As List(Of String) = Nothing
            RunPickedCommand(part, 2, Sub(d)
                                          Dim table = d.Controls.OfType(Of TableLayoutPanel)().Single()
                                          ' Only the labels are collected. The expected single
                                          ' caption P1 shows the dialog offers just the
                                          ' placeholders in the command's own text.
                                          captions = table.Controls.OfType(Of Label)().Select(Function(l) l.Text).ToList()
                                          For Each box In table.Controls.OfType(Of TextBox)()
                                              box.Text = "VN"
                                          Next
                                          ' OK closes the dialog so the amendment goes ahead with
                                          ' VN for P1.
                                          d.DialogResult = DialogResult.OK
                                      End Sub)
            Assert.Equal({"P1"}, captions)
            ' The list shown in the sheet is amended in place: the first employee keeps an empty
            ' value and the second gets VN.
            Assert.Equal({"", "VN"}, list.Select(Function(e) e.Nationality).ToArray())
            ' A fresh load from the store shows the same values, so the amendment was also saved.
            Assert.Equal({"", "VN"}, BO.HR.EMPInfoList.GetEMPInfoList().Select(Function(e) e.Nationality).ToArray())
        End Sub

        <Fact>
        Public Sub CmdButtons_RunOnlyWhileTheirCommandIsOpen()
            Dim c = DataStore.Load("CMD")
            ' Both rows have a ButtonName, so each becomes a sheet action with that caption. They
            ' differ only in Status: 0 for Mail and 2 for Pay.
            c.Rows.Add("C3", GetType(BO.HR.EMPInfo).FullName, "Mail", "EMPQ", "3", "0", "Mail")
            c.Rows.Add("C4", GetType(BO.HR.EMPInfo).FullName, "Pay", "EMPQ", "4", "2", "Pay")
            DataStore.Save(c)
            Dim actions = Open(BO.HR.EMPInfoList.GetEMPInfoList()).MyContentContainerActions()
            ' With Status 0, the button's command can run.
            Assert.True(actions.Single(Function(a) a.Caption = "Mail").Command.CanExecute(Nothing))
            ' With Status 2, the button stays in the sheet but cannot run.
            Assert.False(actions.Single(Function(a) a.Caption = "Pay").Command.CanExecute(Nothing))
        End Sub

        <Fact>
        Public Sub Document_OpensTheFocusedRowsDocuments()
            ' A single row that implements IDocLink, with reference INV-7 and type SI.
            Dim docs As New DocList From {New DocRow With {.Get_DOL_Reference = "INV-7", .Get_TransType = "SI"}}
            Open(docs).LaunchAction("Document")
            Dim sent = _host.Commands.Single()
            Assert.Equal("DQUI", sent.ShortCut)
            ' The DQUI command carries a DQ_ParamsBag whose Reference is the focused row's
            ' document reference.
            Assert.Equal("INV-7", CType(sent.BO, DM.DQ_ParamsBag).Reference)
            ' This removes the first sheet from the form before the employee sheet opens on it.
            _form.Controls.Clear()
            Open(BO.HR.EMPInfoList.GetEMPInfoList()).LaunchAction("Document")
            ' For employee rows, the test expects this alert text instead of a document command.
            Assert.Equal("Document Link Reference is empty", _host.Alerts.Single()._AlertText)
        End Sub

        ''' <summary>
        ''' The smallest row that can serve as a document link: it has only the two IDocLink values.
        ''' </summary>
        Private Class DocRow
            Implements IDocLink
            Public Property Get_DOL_Reference As Object Implements IDocLink.Get_DOL_Reference
            Public Property Get_TransType As Object Implements IDocLink.Get_TransType
        End Class

        ''' <summary>
        ''' Being a BindingList, the list binds to the grid. Its IQueryWorkSheet members return
        ''' fixed names, PostRevision returns 0 and UnlockAll does nothing.
        ''' </summary>
        Private Class DocList
            Inherits System.ComponentModel.BindingList(Of DocRow)
            Implements IQueryWorkSheet
            Public ReadOnly Property myFullName As String = "DocList" Implements IQueryWorkSheet.myFullName
            Public ReadOnly Property IconName As String = "" Implements IQueryWorkSheet.IconName
            Public ReadOnly Property IsolatedFileName As String = "DocList" Implements IQueryWorkSheet.IsolatedFileName
            Public Function PostRevision(pAll As Boolean) As Integer Implements IQueryWorkSheet.PostRevision
                Return 0
            End Function
            Public Sub UnlockAll() Implements IQueryWorkSheet.UnlockAll
            End Sub
        End Class

        <Fact>
        Public Sub Escape_TakesBackTheListsEdit()
            ' In CSLA, BeginEdit takes an undo snapshot while Title is still Before. The change to
            ' After comes after that snapshot.
            Dim list As New EditedList With {.Title = "Before"}
            list.BeginEdit()
            list.Title = "After"
            Dim part = Open(list)
            ' Escape is expected to undo the list's edit back to the snapshot.
            part.LaunchAction("Escape")
            Assert.Equal("Before", list.Title)
        End Sub

        ''' <summary>A list kept as one business object (edited as a whole, so Escape can undo it).</summary>
        Private Class EditedList
            Inherits Csla.Core.BusinessBase
            Implements IQueryWorkSheet, IList
            Public Property Title As String
            ''' <summary>
            ''' This backs every IList member. It stays empty in the test; only Title is edited and
            ''' undone.
            ''' </summary>
            Private ReadOnly _items As New ArrayList
            Public ReadOnly Property myFullName As String = "EditedList" Implements IQueryWorkSheet.myFullName
            Public ReadOnly Property IconName As String = "" Implements IQueryWorkSheet.IconName
            Public ReadOnly Property IsolatedFileName As String = "EditedList" Implements IQueryWorkSheet.IsolatedFileName
            Public Function PostRevision(pAll As Boolean) As Integer Implements IQueryWorkSheet.PostRevision
                Return 0
            End Function
            Public Sub UnlockAll() Implements IQueryWorkSheet.UnlockAll
            End Sub
#Region "IList"
            Default Public Property Item(index As Integer) As Object Implements IList.Item
                Get
                    Return _items(index)
                End Get
                Set(value As Object)
                    _items(index) = value
                End Set
            End Property
            Public ReadOnly Property IsReadOnly As Boolean Implements IList.IsReadOnly
            Public ReadOnly Property IsFixedSize As Boolean Implements IList.IsFixedSize
            Public ReadOnly Property Count As Integer Implements ICollection.Count
                Get
                    Return _items.Count
                End Get
            End Property
            ''' <summary>
            ''' Each instance gets its own lock object for ICollection.SyncRoot.
            ''' </summary>
            Public ReadOnly Property SyncRoot As Object = New Object Implements ICollection.SyncRoot
            Public ReadOnly Property IsSynchronized As Boolean Implements ICollection.IsSynchronized
            Public Sub Clear() Implements IList.Clear
                _items.Clear()
            End Sub
            Public Sub Insert(index As Integer, value As Object) Implements IList.Insert
                _items.Insert(index, value)
            End Sub
            Public Sub Remove(value As Object) Implements IList.Remove
                _items.Remove(value)
            End Sub
            Public Sub RemoveAt(index As Integer) Implements IList.RemoveAt
                _items.RemoveAt(index)
            End Sub
            Public Sub CopyTo(array As Array, index As Integer) Implements ICollection.CopyTo
                _items.CopyTo(array, index)
            End Sub
            Public Function Add(value As Object) As Integer Implements IList.Add
                Return _items.Add(value)
            End Function
            Public Function Contains(value As Object) As Boolean Implements IList.Contains
                Return _items.Contains(value)
            End Function
            Public Function IndexOf(value As Object) As Integer Implements IList.IndexOf
                Return _items.IndexOf(value)
            End Function
            Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
                Return _items.GetEnumerator()
            End Function
#End Region
        End Class
    End Class
End Namespace
