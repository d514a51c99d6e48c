Imports velvatix.Helper
Imports velvatix.UI
Imports velvatix.UI.Forms

Namespace Editors
    ''' <summary>A record with a list field (an order and its lines): its form shows the list in a grid.</summary>
    <Collection("store")>
    Public Class ListFieldTests
        <Fact>
        Public Sub ListField_ShowsTheRecordsItemsInAGrid()
            ' Show followed by DoEvents lets the part build and bind its layout before the test
            ' searches its controls. Disposing the form at the end of Using also removes the part.
            Using frm As New Form
                ' The arguments name SampleOrder by its full type name and give the key O1. The
                ' assertions below depend on the two lines that SampleOrder.GetSampleOrder builds.
                Dim part As New BOEditUC(New velvatixCmdArgs("velvatix.bo.Samples.SampleOrder", "O1"))
                ' The part is connected to a FormsHost from the test project before it is added to
                ' a window.
                part.WireUpTo(New velvatix.Tests.FormsHost)
                frm.Controls.Add(part) : frm.Show() : Application.DoEvents()
                ' Find with True searches the whole nested control tree. Single fails the test
                ' unless exactly one velvatixGrid is named grdLines.
                Dim grid = part.Controls.Find("grdLines", True).OfType(Of velvatixGrid)().Single()
                ' GetSampleOrder creates two lines, Paper and Pens, so the grid must show exactly
                ' two data rows.
                Assert.Equal(2, grid.GridView1.DataRowCount)
                ' Row handle 1 is the second row, so the grid keeps the list's order: Paper at 0
                ' and Pens at 1.
                Assert.Equal("Pens", grid.GridView1.GetRowCellValue(1, "Item"))
            End Using
        End Sub
    End Class
End Namespace

Namespace Global.velvatix.BO.Samples
    ''' <summary>An order with lines, as a business object with a list field.</summary>
    Public Class SampleOrder
        Inherits Csla.Core.BusinessBase
        Implements IGenPartObject
        Public Property OrderCode As String = String.Empty
        ''' <summary>
        ''' This is the list field: each SampleLine is expected to become one grid row, with Item
        ''' and Qty as its cells.
        ''' </summary>
        Public Property Lines As New List(Of SampleLine)
        ''' <summary>
        ''' An empty array, so the order offers no commands of its own.
        ''' </summary>
        Public Property myCommands As Object = New String() {} Implements IGenPartObject.myCommands

        Public Shared Function GetSampleOrder(pId As String) As SampleOrder
            Dim o As New SampleOrder With {.OrderCode = pId, .Lines = New List(Of SampleLine) From {New SampleLine With {.Item = "Paper", .Qty = 2}, New SampleLine With {.Item = "Pens", .Qty = 5}}}
            ' In CSLA, MarkOld clears IsNew and the dirty flag, so the form treats the order as an
            ' unchanged, existing record rather than a new one.
            o.MarkOld()
            Return o
        End Function
    End Class

    ''' <summary>
    ''' A plain class with no business base; only its public properties give the grid something to
    ''' show.
    ''' </summary>
    Public Class SampleLine
        Public Property Item As String
        Public Property Qty As Integer
    End Class
End Namespace

Namespace Editors
    ''' <summary>A Boolean field's check box in a record's form has two states: clicks toggle the field, never leave it empty.</summary>
    <Collection("store")>
    Public Class BooleanFieldTests
        <Fact>
        Public Sub CheckBox_ClicksToggleTheBooleanField()
            ' Each run gets its own temporary folder, so stored records never leak between runs.
            ' The "N" format gives 32 hex digits without hyphens.
            Dim folder = IO.Path.Combine(IO.Path.GetTempPath(), "vtest_" & Guid.NewGuid().ToString("N"))
            ' This is set before the part opens, so the record loads from this empty folder and
            ' any saves go there.
            velvatix.BO.StoreSettings.DataFolder = folder
            Using frm As New Form
                Dim part As New BOEditUC(New velvatixCmdArgs("velvatix.bo.LA.NA", "4000"))
                part.WireUpTo(New velvatix.Tests.FormsHost)
                frm.Controls.Add(part) : frm.Show() : Application.DoEvents()
                ' chkSuspended is a container; the CheckBox the user clicks is its only direct
                ' child of that type.
                Dim box = part.Controls.Find("chkSuspended", True).Single().Controls.OfType(Of CheckBox)().Single()
                ' OnClick is protected, so reflection reaches it. Invoking it runs the box's click
                ' handling without needing real mouse input.
                Dim click = GetType(CheckBox).GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                Dim form = part.Controls.OfType(Of BOUserForm)().Single()
                ' There are three clicks from the record's starting state. The expected sequence
                ' True, False, True shows that each click flips the value and no empty third state
                ' appears.
                For Each expected In {True, False, True}
                    click.Invoke(box, {EventArgs.Empty})
                    ' GetFormVariables exposes the form's field values by name, so this checks the
                    ' value the form holds, not just what the box shows.
                    Assert.Equal(expected, form.GetFormVariables()("Suspended"))
                Next
            End Using
            ' Delete with True removes the folder together with its files. The Exists check covers
            ' runs that wrote nothing.
            If IO.Directory.Exists(folder) Then IO.Directory.Delete(folder, True)
        End Sub
    End Class
End Namespace
