Imports System.IO
Imports velvatix.BO
Imports velvatix.Helper
Imports velvatix.Helper.Context
Imports velvatix.UI

''' <summary>The selector dialogs, answered as a user would (a row focused or ticked, then OK or Cancel), over the seeded employees.</summary>
<Collection("store")>
Public Class AppsDialogTests
    Implements IDisposable
    ''' <summary>
    ''' Each instance gets its own folder under the temp path, named with a fresh GUID in "N" format
    ''' (32 hex digits, no hyphens), so no two runs share stored data; Dispose deletes it again.
    ''' </summary>
    Private ReadOnly _folder As String = Path.Combine(Path.GetTempPath(), "vdlg_" & Guid.NewGuid().ToString("N"))

    ''' <summary>
    ''' xUnit creates a new instance for each test, so this runs before every test and points the
    ''' store, the current user and the user-data folder at this instance's folder. The "store"
    ''' collection keeps these tests from running in parallel with other classes in that collection,
    ''' since these settings are shared static state.
    ''' </summary>
    Public Sub New()
        StoreSettings.DataFolder = _folder
        velvatixContext.CurrentUserCode = "ANNA"
        FileRepository.UserDataFolder = Path.Combine(_folder, "user")
    End Sub

    ''' <summary>While pRun runs, acts on the first shown dialog of type T with pAct.</summary>
    Friend Shared Function Answering(Of T As Form, R)(pAct As Action(Of T), pRun As Func(Of R)) As R
        ' A WinForms timer ticks through the UI thread's message loop, so the handler only gets a
        ' turn while pRun is pumping messages, as a modal ShowDialog does; every 200 ms it looks
        ' for the dialog again.
        Dim _t As New Timer With {.Interval = 200}
        AddHandler _t.Tick, Sub()
                                ' Only visible forms count, and the AppsHost window is skipped, so
                                ' that with T As Form the test host is never taken for the dialog.
                                Dim f = Application.OpenForms.OfType(Of T)().FirstOrDefault(Function(x) x.Visible AndAlso Not TypeOf x Is AppsHost)
                                If f Is Nothing Then Return
                                ' Stopping before acting means pAct runs at most once, even if it
                                ' takes longer than an interval or pumps messages itself.
                                _t.Stop()
                                Try
                                    pAct(f)
                                Catch ex As Exception
                                    ' Setting DialogResult on a modal form closes it, so a failing
                                    ' action still ends ShowDialog instead of leaving pRun
                                    ' blocked; the exception is swallowed, and the dialog's own
                                    ' result for Abort is what pRun then returns.
                                    f.DialogResult = DialogResult.Abort
                                End Try
                            End Sub
        _t.Start()
        Try
            ' pRun usually opens the dialog modally; whatever it returns is passed straight
            ' through.
            Return pRun()
        Finally
            ' Disposing in Finally stops the timer even when pRun throws or the dialog never
            ' showed, so no stray tick reaches a later test.
            _t.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Controls.Find with True searches all nested children by Name; First throws if no control of
    ''' type C has that name, so a renamed designer control fails the test at once.
    ''' </summary>
    Friend Shared Function Find(Of C As Control)(pForm As Control, pName As String) As C
        Return pForm.Controls.Find(pName, True).OfType(Of C)().First()
    End Function

    Friend Shared Sub Click(pButton As Control)
        ' OnClick is protected, so it is called through reflection; this raises Click as a real
        ' click would and works for any Control, not only Button with its PerformClick.
        GetType(Control).GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(pButton, {EventArgs.Empty})
    End Sub

    ''' <summary>
    ''' Each selector dialog here holds its grid in a GridControl named "GridEX1"; the cast throws
    ''' if its MainView is not a GridView.
    ''' </summary>
    Private Shared Function View(pForm As Form) As DevExpress.XtraGrid.Views.Grid.GridView
        Return CType(Find(Of DevExpress.XtraGrid.GridControl)(pForm, "GridEX1").MainView, DevExpress.XtraGrid.Views.Grid.GridView)
    End Function

    <Fact> Public Sub ValueSelector_gives_the_focused_code_and_the_start_value_on_cancel()
        Dim _emps = HR.EMPInfoList.GetEMPInfoList()
        ' Row handle 1 is the second row, so OK must give its code "E002"; the next call cancels
        ' and must get back the start value "E001" it passed in.
        Assert.Equal("E002", Answering(Of ValueSelector, String)(Sub(f)
                                                                      View(f).FocusedRowHandle = 1
                                                                      Click(Find(Of Control)(f, "btnOK"))
                                                                  End Sub, Function() ValueSelector.SelectValue(_emps, "Employee", "E001")))
        Assert.Equal("E001", Answering(Of ValueSelector, String)(Sub(f) Click(Find(Of Control)(f, "btnCancel")), Function() ValueSelector.SelectValue(_emps, "Employee", "E001")))
        ' SelectID is expected to return the focused item's string form, so the expected value
        ' comes from the first list item's ToString rather than a literal.
        Assert.Equal(_emps(0).ToString(), Answering(Of ValueSelector, String)(Sub(f)
                                                                                   View(f).FocusedRowHandle = 0
                                                                                   Click(Find(Of Control)(f, "btnOK"))
                                                                               End Sub, Function() ValueSelector.SelectID(_emps, "Employee")))
    End Sub

    ''' <summary>
    ''' In the multi selector SelectRow ticks rows; SelectValues joins the ticked codes with commas
    ''' in row order, so rows 0 and 1 give "E001,E002".
    ''' </summary>
    <Fact> Public Sub MultiValueSelector_gives_the_ticked_codes()
        Dim _emps = HR.EMPInfoList.GetEMPInfoList()
        Assert.Equal("E001,E002", Answering(Of MultiValueSelector, String)(Sub(f)
                                                                                View(f).SelectRow(0) : View(f).SelectRow(1)
                                                                                Click(Find(Of Control)(f, "btnOK"))
                                                                            End Sub, Function() MultiValueSelector.SelectValues(_emps, "Employees")))
        ' SelectList gets only the table name "EMP" and loads the rows itself; it returns the
        ' picked objects rather than codes.
        Dim _list = Answering(Of MultiValueSelector, List(Of Object))(Sub(f)
                                                                          View(f).SelectRow(1)
                                                                          Click(Find(Of Control)(f, "btnOK"))
                                                                      End Sub, Function() MultiValueSelector.SelectList("EMP"))
        ' Single throws unless exactly one item came back, and the cast checks that it is an
        ' employee object.
        Assert.Equal("E002", CType(_list.Single(), HR.EMPInfo).EmplCode)
    End Sub

    <Fact> Public Sub RangeSelector_gives_first_and_last_selected()
        ' The test expects SelectRange to fill these two variables; they start empty and are read
        ' after the dialog closes.
        Dim _from = "", _to = ""
        ' The Boolean result only fits Answering's signature; SelectRange's own return value is
        ' not used.
        Answering(Of RangeSelector, Boolean)(Sub(f)
                                                 View(f).SelectRow(0) : View(f).SelectRow(1)
                                                 Click(Find(Of Control)(f, "btnOK"))
                                             End Sub, Function()
                                                          RangeSelector.SelectRange("EMP", _from, _to)
                                                          Return True
                                                      End Function)
        ' Ticking rows 0 and 1 must put the first ticked code in _from and the last in _to.
        Assert.Equal({"E001", "E002"}, {_from, _to})
        ' the size the window was left at is the size it opens at next time
        Dim _size As Size
        ' Two rounds of the same dialog: the first resizes it to 720x480 and cancels, the second
        ' only records the size it opened at. Both rounds cancel, so the size must persist even
        ' when no range is chosen.
        For Each _act As Action(Of RangeSelector) In {Sub(f As RangeSelector) f.Size = New Size(720, 480), Sub(f As RangeSelector) _size = f.Size}
            Answering(Of RangeSelector, Boolean)(Sub(f)
                                                     _act(f)
                                                     Click(Find(Of Control)(f, "btnCancel"))
                                                 End Sub, Function()
                                                              RangeSelector.SelectRange("EMP", _from, _to)
                                                              Return True
                                                          End Function)
        Next
        Assert.Equal(New Size(720, 480), _size)
    End Sub

    <Fact> Public Sub PreviewDataTable_gives_the_selected_rows()
        ' Two rows, "A" and "B", so selecting row handle 1 must return the row holding "B".
        Dim _t As New DataTable("T")
        _t.Columns.Add("Code") : _t.Rows.Add("A") : _t.Rows.Add("B")
        ' The dialog is built by the test, so ShowDialog runs on this instance and
        ' _ReturnSelectedLine is read from it after it closes; Using disposes it only then.
        Using _p As New PreviewDataTable(_t, "PreviewTest", "Rows")
            Assert.Equal(DialogResult.OK, Answering(Of PreviewDataTable, DialogResult)(Sub(f)
                                                                                          View(f).SelectRow(1)
                                                                                          Click(Find(Of Control)(f, "btnOK"))
                                                                                      End Sub, Function() _p.ShowDialog()))
            Assert.Equal("B", CType(_p._ReturnSelectedLine.Single(), DataRow)("Code"))
        End Using
    End Sub

    <Fact> Public Sub PeriodSelector_cancel_or_ok_on_the_unmoved_range_keeps_the_default()
        ' Cancel must return the start value "2024-3" unchanged, while OK on the untouched range
        ' returns it in the dialog's own form, "003/2024". DialogResult is set directly here,
        ' without any button.
        Assert.Equal("2024-3", Answering(Of PeriodSelector, String)(Sub(f) f.DialogResult = DialogResult.Cancel, Function() PeriodSelector.SelectValue("2024-3")))
        Assert.Equal("003/2024", Answering(Of PeriodSelector, String)(Sub(f) f.DialogResult = DialogResult.OK, Function() PeriodSelector.SelectValue("2024-3")))
        ' a digit typed into a period box stays there; Enter moves on
        Dim _focus As New List(Of String)
        Answering(Of PeriodSelector, String)(Sub(f)
                                                 ' Focus is put on txtFrom through ActiveControl so
                                                 ' the form-level key handling sees it as the current
                                                 ' box.
                                                 f.ActiveControl = Find(Of Control)(f, "txtFrom")
                                                 For Each _key In {Keys.D2, Keys.Enter}
                                                     ' Keys go to the form's protected OnKeyDown, not to
                                                     ' the text box, so the form's own handling is what
                                                     ' moves focus; ActiveControl's name is recorded
                                                     ' after each key, giving _focus(0) after "2" and
                                                     ' _focus(1) after Enter.
                                                     GetType(Control).GetMethod("OnKeyDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f, {New KeyEventArgs(_key)})
                                                     _focus.Add(f.ActiveControl.Name)
                                                 Next
                                                 ' Once the keys are checked the dialog is cancelled;
                                                 ' its returned value is ignored.
                                                 f.DialogResult = DialogResult.Cancel
                                             End Sub, Function() PeriodSelector.SelectValue("2024-3"))
        Assert.Equal("txtFrom", _focus(0))
        Assert.NotEqual("txtFrom", _focus(1))
    End Sub

    <Fact> Public Sub AskDataSource_reads_an_existing_file()
        ' The constructor only sets the folder path, so the folder has to be created before the
        ' file is written.
        Directory.CreateDirectory(_folder)
        Dim _file = Path.Combine(_folder, "v.xml")
        ' Any existing file will do here; this minimal root element gives it well-formed XML.
        File.WriteAllText(_file, "<VOCAs/>")
        Using _dlg As New AskDataSource
            Assert.Equal(DialogResult.OK, Answering(Of AskDataSource, DialogResult)(Sub(f)
                                                                                       Find(Of Control)(f, "txtImportFile").Text = _file
                                                                                       Click(Find(Of Control)(f, "btnReadFile"))
                                                                                   End Sub, Function() _dlg.ShowDialog()))
            ' _fileName is read after ShowDialog returns, to check the dialog kept the path that
            ' was typed.
            Assert.Equal(_file, _dlg._fileName)
        End Using
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Try
            ' Deletion is recursive. DirectoryNotFoundException derives from IOException, so a
            ' test that never created the folder passes cleanup too, as does one whose files are
            ' still held open.
            Directory.Delete(_folder, True)
        Catch ex As IOException
        End Try
    End Sub
End Class
