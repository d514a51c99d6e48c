Imports System.IO
Imports DevExpress.XtraEditors.Controls
Imports velvatix.BO
Imports velvatix.BO.Forms
Imports velvatix.Helper
Imports velvatix.UI
Imports velvatix.UI.Forms

Namespace Editors
    ''' <summary>The choice editors of a form: a radio group over the cell's list, a combo over a lookup list (its
    ''' Plus asks the host to create a new item), each keeping its settings.</summary>
    <Collection("store")>
    Public Class ChoiceEditorTests
        Implements IDisposable
        ''' <summary>
        ''' Each test instance gets its own empty data folder.
        ''' </summary>
        Private ReadOnly _folder As String = Path.Combine(Path.GetTempPath(), "vtest_" & Guid.NewGuid().ToString("N"))
        ''' <summary>
        ''' A real shown form, so the editors get handles and their popups can open.
        ''' </summary>
        Private ReadOnly _frm As New Form
        ''' <summary>
        ''' Records the commands the editors send, such as the Plus button's request.
        ''' </summary>
        Private ReadOnly _host As New velvatix.Tests.FormsHost
        Private ReadOnly _form As New UserForm

        ''' <summary>
        ''' Two LOOKUP rows under the category CUR, read by the combo's lookup tests.
        ''' </summary>
        Public Sub New()
            StoreSettings.DataFolder = _folder
            Dim t As New DataTable("LOOKUP")
            t.Columns.Add("LookupCategory") : t.Columns.Add("Code") : t.Columns.Add("Description")
            t.Rows.Add("CUR", "EUR", "Euro") : t.Rows.Add("CUR", "USD", "US dollar")
            DataStore.Save(t)
            Dim part As New FORMUC(New velvatixCmdArgs("FORMUC", "ORDER"))
            ' Wiring to the host makes the part's commands land in _host.Commands.
            part.WireUpTo(_host)
            part.HostForm(_form)
            part.Dock = DockStyle.Fill
            ' Shown and pumped once so the layout exists before editors are placed on it.
            _frm.Controls.Add(part) : _frm.Show() : Application.DoEvents()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            _frm.Dispose()
            If Directory.Exists(_folder) Then Directory.Delete(_folder, True)
        End Sub

        ''' <summary>
        ''' Builds the editor item for the requested type and adds it to the form's layout.
        ''' </summary>
        Private Function Place(pInfo As CellInfo, pType As CtrlType) As Control
            Dim item = velvatixEditorFactory.BuildLayoutControlItem(pInfo, pType)
            _form.FLC.AddItem(item)
            ' Calls the step that runs after restored settings, which loads the editor's list and
            ' value.
            CType(item.Control, IpbsEditor).SettingsAfterRestoring()
            Application.DoEvents()
            Return item.Control
        End Function

        <Fact>
        Public Sub Radio_ChoosingAnItem_GivesItsValue_AndTheFormTakesIt()
            ' The cell's Text gives the starting choice, and its ValidationList gives the buttons.
            Dim radio = CType(Place(New CellInfo With {.Name = "Priority", .Text = "Low", .ValidationList = New List(Of String) From {"Low", "High"}}, CtrlType.RADIO), velvatixRadio)
            Assert.Equal("Low", radio.Value)
            ' Placing the editor must not mark the form dirty; only a user choice does.
            Assert.False(_form.IsDirty)
            radio.Controls(0).Controls.OfType(Of RadioButton)().Single(Function(b) b.Text = "High").Checked = True
            Assert.Equal("High", radio.Value)
            Assert.True(_form.IsDirty)
        End Sub

        <Fact>
        Public Sub ButtonEdit_OverTheCellsList_OffersItsValues()
            Dim items = {"Draft", "Open"}.Select(Function(v) CObj(New LOOKUPInfo With {.Code = v, .Description = v})).ToArray()
            ' With no control type the factory builds a button edit over the cell's items.
            Dim ed = CType(Place(New CellInfo With {.Name = "Status", .MappedToField = "Status", .Text = "Draft", .Items = items}, CtrlType.None), velvatixButtonEdit)
            Dim offered = 0
            ' The glyph button opens a modal selector, so a 50 ms timer polls for it. It counts
            ' the private item list by reflection, picks Open and closes with OK.
            Dim timer As New Timer With {.Interval = 50}
            AddHandler timer.Tick, Sub()
                                       Dim s = Application.OpenForms.OfType(Of ValueSelector)().FirstOrDefault(Function(f) f.Visible)
                                       If s Is Nothing Then Return
                                       timer.Stop()
                                       offered = CType(s.GetType().GetField("_list", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(s), IEnumerable).Cast(Of Object)().Count()
                                       s.Code = "Open"
                                       s.DialogResult = DialogResult.OK
                                   End Sub
            timer.Start()
            ' Blocks until the selector closes.
            ed.PerformClick(ed.Properties.Buttons.Cast(Of EditorButton)().Single(Function(b) b.Kind = ButtonPredefines.Glyph))
            Assert.Equal(2, offered)
            Assert.Equal("Open", ed.Text)
        End Sub

        <Fact>
        Public Sub Combo_DropDown_ShowsTheCellsList_AndTakesTheChosenValue()
            Dim items = {"Draft", "Open"}.Select(Function(v) CObj(New LOOKUPInfo With {.Code = v, .Description = v})).ToArray()
            Dim combo = CType(Place(New CellInfo With {.Name = "Status", .MappedToField = "Status", .CellAddress = "B5", .Text = "Draft", .Items = items}, CtrlType.COMBO), velvatixCombo)
            Dim shown = 0
            ' The drop-down opens a popup with a grid. The timer picks its second row, Open, and
            ' presses Enter through the protected key handler.
            Dim timer As New Timer With {.Interval = 300}
            AddHandler timer.Tick, Sub()
                                       Dim f = Application.OpenForms.OfType(Of DevExpress.XtraEditors.Popup.PopupSearchLookUpEditForm)().FirstOrDefault(Function(x) x.Visible)
                                       If f Is Nothing Then Return
                                       timer.Stop()
                                       Dim g = f.Controls.OfType(Of DataGridView)().Single()
                                       shown = g.Rows.Count
                                       g.CurrentCell = g.Rows(1).Cells(0)
                                       g.GetType().GetMethod("OnKeyDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(g, {New KeyEventArgs(Keys.Enter)})
                                   End Sub
            timer.Start()
            ' Any button but Plus opens the drop-down; Plus asks for a new item.
            combo.PerformClick(combo.Properties.Buttons.Cast(Of EditorButton)().First(Function(b) b.Kind <> ButtonPredefines.Plus))
            Assert.Equal(2, shown)
            Assert.Equal("Open", combo.Value)
        End Sub

        <Fact>
        Public Sub Combo_ListsTheLookup_PlusAsksForANewItem_SettingsRoundTrip()
            Dim info As New CellInfo With {.Name = "Currency", .MappedToField = "Currency", .CellAddress = "B2"}
            Dim combo = CType(Place(info, CtrlType.COMBO), velvatixCombo)
            ' Setting the lookup code loads the CUR rows, EUR and USD.
            combo.LookupCode = "CUR"
            combo.NewCommand = "velvatix.bo.LA.NA"
            Assert.Equal({"EUR", "USD"}, CType(combo.Properties.DataSource, IEnumerable).Cast(Of IInfo)().Select(Function(i) i.Code).ToArray())
            ' The value is the code, and the text shows its description.
            combo.Value = "USD"
            Assert.Equal("US dollar", combo.Text)
            combo.PerformClick(combo.Properties.Buttons.Cast(Of EditorButton)().Single(Function(b) b.Kind = ButtonPredefines.Plus))
            ' Plus sends one command to the host, with action=Create.
            Assert.Equal("Create", _host.Commands.Single().GetValueByKey("action"))

            Dim again = velvatixCombo.CreateCombo(New CellInfo With {.Name = "Currency", .MappedToField = "Currency", .CellAddress = "B2"})
            ' The saved settings, given to a new combo, carry the lookup code and the new-item
            ' command.
            again.RestoreSettings(combo.SaveSettings())
            again.SettingsAfterRestoring()
            Assert.Equal("CUR", again.LookupCode)
            Assert.Equal("velvatix.bo.LA.NA", again.NewCommand)
            Assert.Equal(2, CType(again.Properties.DataSource, IEnumerable).Cast(Of Object)().Count())
            ' the cell's lookup query becomes one with other columns: the combo lists it by its columns
            info.CurrentLookupTag = "LOOKUP|{Description}"
            combo.UpdateControlValue()
            Assert.Equal("Description", combo.Properties.ValueMember)
            ' Both LOOKUP rows are listed.
            Assert.Equal(2, CType(combo.Properties.DataSource, DataTable).Rows.Count)
        End Sub
    End Class
End Namespace
