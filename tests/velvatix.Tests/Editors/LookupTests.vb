Imports System.IO
Imports DevExpress.XtraEditors.Controls
Imports velvatix.BO
Imports velvatix.Helper
Imports velvatix.Helper.Context
Imports velvatix.UI
Imports velvatix.UI.Forms

Namespace Editors
    ''' <summary>The button-edit lookups of a record's form (velvatix.bo.LA.NA): GO picks from a lookup list, the calendar a date, Plus creates the record it names and takes its key.</summary>
    <Collection("store")>
    Public Class LookupTests
        Implements IDisposable
        ''' <summary>
        ''' xUnit creates a new instance for each test, so every test gets its own folder and its
        ''' own store.
        ''' </summary>
        Private ReadOnly _folder As String = Path.Combine(Path.GetTempPath(), "vtest_" & Guid.NewGuid().ToString("N"))
        Private ReadOnly _form As New Form
        ''' <summary>
        ''' The host collects what the parts send: Commands, Handlers and Alerts are read back by
        ''' the assertions.
        ''' </summary>
        Private ReadOnly _host As New velvatix.Tests.FormsHost

        ''' <summary>
        ''' This runs before each test. It points the store at the fresh folder, sets the current
        ''' user, and saves a LOOKUP table.
        ''' </summary>
        Public Sub New()
            StoreSettings.DataFolder = _folder
            velvatixContext.CurrentUserCode = "ANNA"
            Dim t As New DataTable("LOOKUP")
            t.Columns.Add("LookupCategory") : t.Columns.Add("Code") : t.Columns.Add("Description")
            ' The CUR category has exactly two codes, which is why the lookup-edit test expects
            ' two offered entries and can pick USD.
            t.Rows.Add("CUR", "EUR", "Euro") : t.Rows.Add("CUR", "USD", "US dollar")
            DataStore.Save(t)
        End Sub

        ''' <summary>
        ''' This runs after each test. It closes the form together with every part opened on it,
        ''' then deletes the test's folder.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            _form.Dispose()
            If Directory.Exists(_folder) Then Directory.Delete(_folder, True)
        End Sub

        ''' <summary>
        ''' Each call adds another part to the same form, so the Plus test ends up with two parts on
        ''' it.
        ''' </summary>
        Private Function OpenNA(pArgs As velvatixCmdArgs) As BOEditUC
            Dim part As New BOEditUC(pArgs)
            part.WireUpTo(_host)
            _form.Controls.Add(part) : _form.Show() : Application.DoEvents()
            Return part
        End Function

        ''' <summary>
        ''' Single fails unless exactly one button edit with that name exists anywhere in the part's
        ''' control tree.
        ''' </summary>
        Private Shared Function Edit(pPart As Control, pName As String) As velvatixButtonEdit
            Return pPart.Controls.Find(pName, True).OfType(Of velvatixButtonEdit)().Single()
        End Function


        <Fact>
        Public Sub GoButton_PicksFromTheLookupList_IntoTheRecord()
            Dim part = OpenNA(New velvatixCmdArgs("velvatix.bo.LA.NA", "4000"))
            Dim cur = Edit(part, "bedCurrency")
            cur.LookupCode = "CUR" ' as the form's layout sets it
            ' The GO button is the one of Glyph kind. Single fails if the editor has none of that
            ' kind or several.
            Dim go = cur.Properties.Buttons.Cast(Of EditorButton)().Single(Function(b) b.Kind = ButtonPredefines.Glyph)
            ' The callback answers the ValueSelector once it is shown, because the click waits for
            ' that dialog to close. It sets USD and closes with OK.
            FormsHost.WhenShown(Of ValueSelector)(Sub(s)
                                            s.Code = "USD"
                                            s.DialogResult = DialogResult.OK
                                        End Sub)
            cur.PerformClick(go)
            Assert.Equal("USD", cur.Text)
            Edit(part, "bedDescriptn").EditValue = "Sales"
            part.LaunchAction("Save")
            ' GetNA reads the stored record back, so this checks the value that Save wrote, not
            ' just the editor's text.
            Assert.Equal("USD", BO.LA.NA.GetNA("4000").Currency)
        End Sub

        <Fact>
        Public Sub CalendarButton_AsksForADate()
            Dim part = OpenNA(New velvatixCmdArgs("velvatix.bo.LA.NA", "4000"))
            Dim ed = Edit(part, "bedAccntType")
            ed.LookupCode = "Date"
            ' The filter answers only a form holding a MonthCalendar, so any other form shown
            ' meanwhile is left alone.
            FormsHost.WhenShown(Of Form)(Sub(f)
                                   f.Controls.OfType(Of MonthCalendar)().Single().SetDate(New Date(2026, 12, 24))
                                   f.DialogResult = DialogResult.OK
                               End Sub, Function(f) f.Controls.OfType(Of MonthCalendar)().Any())
            ' With LookupCode set to Date, the first button opens the calendar instead of a lookup
            ' list.
            ed.PerformClick(ed.Properties.Buttons(0))
            ' The picked day is expected back as year-month-day text with hyphens.
            Assert.Equal("2026-12-24", ed.Text)
        End Sub

        <Fact>
        Public Sub PlusButton_CreatesTheRecord_AndTakesItsKey()
            Dim part = OpenNA(New velvatixCmdArgs("velvatix.bo.LA.NA", "4000"))
            Dim ed = Edit(part, "bedAccntType")
            ' The command names the record type to create, plus a Currency preset of EUR that the
            ' new record should start with.
            ed.NewCommand = "velvatix.bo.LA.NA?Currency=EUR"
            ed.PerformClick(ed.Properties.Buttons.Cast(Of EditorButton)().Single(Function(b) b.Kind = ButtonPredefines.Plus))
            ' the shell opens the part the command names; it starts a new record with the command's presets
            Dim sent = _host.Commands.Single()
            ' The command the host received is opened as a second part, which is what the shell
            ' does with it.
            Dim created = OpenNA(sent)
            Assert.Equal("EUR", Edit(created, "bedCurrency").EditValue)
            Dim form = created.Controls.OfType(Of BOUserForm)().Single()
            ' EnterEditor precedes each value, as when a user focuses the field before typing.
            form.EnterEditor(Edit(created, "bedAccntCode"))
            Edit(created, "bedAccntCode").EditValue = "4900"
            form.EnterEditor(Edit(created, "bedDescriptn"))
            Edit(created, "bedDescriptn").EditValue = "Other"
            created.LaunchAction("Save")
            created.OnNavigatedFrom(Nothing) ' its window closes
            ' The first part registered exactly one handler with the host. Calling it tells the
            ' part the created window has closed, so it takes the new key 4900.
            _host.Handlers.Single().Invoke(Nothing, Nothing)
            Assert.Equal("4900", ed.Text)
            ' The EUR preset survives Save into the stored record 4900.
            Assert.Equal("EUR", BO.LA.NA.GetNA("4900").Currency)
        End Sub

        <Fact>
        Public Sub LookupEdit_PicksFromTheListItsCodeNames()
            ' BuildLayoutControl returns a layout item; its Control is the lookup editor itself,
            ' built with EUR as the preset.
            Dim item = velvatix.UI.Controls.velvatixLookupEdit.BuildLayoutControl(New LookupEditInfo With {.Id = "CUR", .Description = "Currency", .LookupCode = "CUR", .IsMultivalue = False, .PresetValue = "EUR"})
            Dim ed = CType(item.Control, velvatix.UI.Controls.velvatixLookupEdit)
            _form.Controls.Add(ed) : _form.Show() : Application.DoEvents()
            Dim offered = 0
            FormsHost.WhenShown(Of ValueSelector)(Sub(s)
                                            ' The selector's private _list field is read by
                                            ' reflection to count the entries it offers. Only the
                                            ' two CUR rows saved in the constructor should appear.
                                            offered = CType(s.GetType().GetField("_list", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(s), IEnumerable).Cast(Of Object)().Count()
                                            s.Code = "USD"
                                            s.DialogResult = DialogResult.OK
                                        End Sub)
            ed.PerformClick(ed.Properties.Buttons(0))
            Assert.Equal(2, offered)
            Assert.Equal("USD", ed.Text)
        End Sub
    End Class
End Namespace
