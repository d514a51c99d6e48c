Imports velvatix.UI.Dashboard

''' <summary>A user types values and formulas into the cells of a dashboard's Spread gadget and sees the results.</summary>
Public Class SpreadGadgetTests
    Inherits SpreadTestBase

    <Fact>
    Public Sub TypedFormula_ShowsItsResult_AndFollowsTheCellItRefersTo()
        Calendar()
        Using _form As New Form, _gadget As New SpreadGadget(String.Empty)
            _gadget.Dock = DockStyle.Fill
            _form.Controls.Add(_gadget)
            _form.Show()
            Dim _grid = FindGrid(_gadget)
            TypeIn(_grid, 0, "2024-12-30")
            TypeIn(_grid, 1, "2025-01-03")
            TypeIn(_grid, 2, "=WDayCount(A1,A2)")
            TypeIn(_grid, 3, "=IsHoliday(""2025-01-01"")")
            Assert.Equal("4", _grid(0, 2).Value)
            Assert.Equal("TRUE", _grid(0, 3).Value)
            TypeIn(_grid, 1, "2025-01-10")
            Assert.Equal("10", _grid(0, 2).Value)
        End Using
    End Sub

    Private Shared Function FindGrid(pParent As Control) As DataGridView
        For Each _c As Control In pParent.Controls
            Dim _grid = If(TryCast(_c, DataGridView), FindGrid(_c))
            If _grid IsNot Nothing Then Return _grid
        Next
        Return Nothing
    End Function

    ''' <summary>Types a text into a cell of column A and ends the edit, as Enter does.</summary>
    Private Shared Sub TypeIn(pGrid As DataGridView, pRow As Integer, pText As String)
        pGrid.CurrentCell = pGrid(0, pRow)
        pGrid.BeginEdit(True)
        pGrid.EditingControl.Text = pText
        pGrid.EndEdit()
        Application.DoEvents()
    End Sub
End Class
