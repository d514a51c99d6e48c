Imports velvatix.BO.Forms
Imports velvatix.Helper
Imports velvatix.UI
Imports velvatix.UI.Forms

Namespace Editors
    ''' <summary>A form's tree range ("tree_"): parents sum their leaves, levels take their look, action columns and the
    ''' select command run URL commands with the node's values, and its settings survive save and restore.</summary>
    Public Class TreeListTests
        Implements IDisposable
        Private ReadOnly _frm As New Form
        Private ReadOnly _host As New velvatix.Tests.FormsHost
        ''' <summary>
        ''' The wrapper built from the range info. The Tree property below reaches the DevExpress
        ''' TreeList inside it.
        ''' </summary>
        Private ReadOnly _tree As velvatixTreeList

        ''' <summary>
        ''' This runs before each test and builds a fresh three-node tree on a newly shown form.
        ''' </summary>
        Public Sub New()
            Dim t As New DataTable("tree_Budget")
            t.Columns.Add("ID", GetType(Integer)) : t.Columns.Add("ParentID", GetType(Integer))
            t.Columns.Add("Account") : t.Columns.Add("Amount", GetType(Decimal))
            ' No row has ID 0, so ParentID 0 makes Costs the root. Its own Amount of 0 means any
            ' non-zero total on it must come from Rent and Power.
            t.Rows.Add(1, 0, "Costs", 0D) : t.Rows.Add(2, 1, "Rent", 1200D) : t.Rows.Add(3, 1, "Power", 300D)
            ' The range is named with the tree_ prefix and carries its data table directly.
            Dim info As New TableRangeInfo With {.Name = "tree_Budget", ._nameRange = "tree_Budget", ._data = t}
            For Each c In {"Account", "Amount"}
                info.Columns.Add(New ColumnInfo With {.ColumnName = c})
            Next
            _tree = velvatixTreeList.CreateTree(info)
            ' A FORMUC hosts a UserForm whose FLC holds the tree, so the tree can send commands
            ' through the part to the host.
            Dim part As New FORMUC(New velvatixCmdArgs("FORMUC", "BUDGET"))
            part.WireUpTo(_host)
            Dim form As New UserForm
            form.FLC.Controls.Add(_tree)
            part.HostForm(form)
            part.Dock = DockStyle.Fill
            _frm.Controls.Add(part) : _frm.Show() : Application.DoEvents()
            ' This is called after the form is shown, when the tree control has been built.
            _tree.SettingsAfterRestoring()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            _frm.Dispose()
        End Sub

        Private ReadOnly Property Tree As DevExpress.XtraTreeList.TreeList
            Get
                Return _tree.Controls.OfType(Of DevExpress.XtraTreeList.TreeList)().Single()
            End Get
        End Property

        <Fact>
        Public Sub SumColumn_ParentShowsTheSumOfItsLeaves()
            ' Costs should show 1200 + 300 = 1500, not its own 0.
            _tree.AddSumColumn("Amount")
            Dim costs = Tree.FindNodeByKeyID(1)
            Assert.Equal(1500D, CDec(costs.GetDisplayText("Amount")))
            _tree.RemoveSumColumn("Amount")
            ' Once the sum column is removed, the parent shows its own stored 0 again.
            Assert.Equal(0D, CDec(costs.GetDisplayText("Amount")))
        End Sub

        <Fact>
        Public Sub ActionColumn_RunsItsCommandWithTheNodesValues_AndSettingsRoundTrip()
            _tree.ActionColumns.Add(New ColumnURLCommand With {.Id = "Open", .Header = "Open", .UrlCommand = "velvatix.bo.LA.NA?id=[Account]"})
            _tree.SelectCommand = New URLCommand With {.CommandText = "EMPQ?acc=[Account]"}
            _tree.AddSumColumn("Amount")
            _tree.LevelAppearances.Add(New DevExpress.Utils.AppearanceObject With {.ForeColor = Color.Red})
            ' Save and restore round-trip the action column, select command, sum column and level
            ' colour through the returned settings.
            Dim xml = _tree.SaveSettings()
            _tree.RestoreSettings(xml)
            _tree.SettingsAfterRestoring()
            ' A second call is made on purpose. The Single check below expects exactly one Open
            ' column, so repeating the call must not duplicate it.
            _tree.SettingsAfterRestoring()
            Assert.Single(Tree.Columns.Cast(Of DevExpress.XtraTreeList.Columns.TreeListColumn)(), Function(c) c.Caption = "Open")
            Assert.True(_tree.ContainsSumColumn("Amount"))
            Assert.Equal(Color.Red, _tree.LevelAppearances(0).ForeColor)
            ' the root level's cells show in its colour, the next level keeps the default
            Dim grd = Tree.Controls.OfType(Of DataGridView)().Single()
            ' This invokes the protected OnCellFormatting for column 1 of a row, with a fresh
            ' style, and returns the colour the tree's formatting applied.
            Dim styleOf = Function(row As Integer)
                              Dim fe As New DataGridViewCellFormattingEventArgs(1, row, "", GetType(String), New DataGridViewCellStyle)
                              grd.GetType().GetMethod("OnCellFormatting", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(grd, {fe})
                              Return fe.CellStyle.ForeColor
                          End Function
            ' Row 0 is the root Costs, which takes the first level appearance.
            Assert.Equal(Color.Red, styleOf(0))
            Assert.NotEqual(Color.Red, styleOf(1))

            ' Focusing Rent runs the select command; acc=Rent is the only non-empty pair it sends.
            Tree.FocusedNode = Tree.FindNodeByKeyID(2)
            Assert.Equal("acc=Rent", _host.Commands.Last().GetNonEmptyDictionary().Select(Function(kv) kv.Key & "=" & kv.Value).Single())
            ' the user clicks the node's cell in the action column
            Dim grid = Tree.Controls.OfType(Of DataGridView)().Single()
            Dim col = grid.Columns.Cast(Of DataGridViewColumn)().Single(Function(c) c.HeaderText = "Open")
            ' The action column's cell in the focused Rent row becomes current before the click.
            grid.CurrentCell = grid.CurrentRow.Cells(col.Index)
            Dim r = grid.GetCellDisplayRectangle(col.Index, grid.CurrentRow.Index, False)
            ' The point is two pixels inside the cell, shifted by the grid's position, because the
            ' tree's mouse events use the tree's own coordinates.
            Tree.GetType().GetMethod("OnMouseClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Tree, {New MouseEventArgs(MouseButtons.Left, 1, grid.Left + r.X + 2, grid.Top + r.Y + 2, 0)})
            Assert.Equal("velvatix.bo.LA.NA", _host.Commands.Last().ShortCut)
            ' [Account] in the action column's command takes the clicked node's value.
            Assert.Equal("Rent", _host.Commands.Last().GetValueByKey("id"))
        End Sub

        <Fact>
        Public Sub LeavingANode_RunsItsInsertUpdateCommand()
            ' Both placeholders are filled from the node that is left, not the one that is
            ' entered.
            _tree.InsertUpdateCommand = New URLCommand With {.CommandText = "SaveLine?Account=[Account]&Amount=[Amount]"}
            _tree.SelectCommand = New URLCommand With {.CommandText = "EMPQ?acc=[Account]"}
            Tree.FocusedNode = Tree.FindNodeByKeyID(2)
            _host.Commands.Clear()
            ' Moving from Rent to Power sends the select command for Power first, then SaveLine
            ' for Rent.
            Tree.FocusedNode = Tree.FindNodeByKeyID(3)
            Assert.Equal({"EMPQ", "SaveLine"}, _host.Commands.Select(Function(c) c.ShortCut).ToArray())
            Assert.Equal("Rent", _host.Commands(1).GetValueByKey("Account"))
            ' without a select command the node that was left is saved all the same
            _tree.SelectCommand = New URLCommand
            _host.Commands.Clear()
            Tree.FocusedNode = Tree.FindNodeByKeyID(2)
            Assert.Equal({"SaveLine"}, _host.Commands.Select(Function(c) c.ShortCut).ToArray())
            ' This time the node that was left is Power, so it is the one saved.
            Assert.Equal("Power", _host.Commands(0).GetValueByKey("Account"))
        End Sub
    End Class
End Namespace
