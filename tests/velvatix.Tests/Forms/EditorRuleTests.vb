Imports velvatix.BO.Forms
Imports velvatix.UI.Forms

''' <summary>The rules the form editors rest on: Y/N/empty check boxes, editable (key) fields, editors chosen by field type.</summary>
Public Class EditorRuleTests
    <Fact>
    Public Sub CheckBox_TakesAndGivesYN_EmptyIsGrayed()
        ' Value maps text to the check state. "Y" reads back as "Y" and "false" as "N". An empty
        ' string gives the grayed (indeterminate) state and reads back as empty. Unrecognized text
        ' such as "yes" also reads back as empty.
        Dim c = velvatixCheckBox.CreateCheckBox(New CellInfo With {.Name = "Flag", .MappedToField = "Flag", .Text = "Y"})
        c.Value = "Y"
        Assert.Equal("Y", c.Value)
        c.Value = "false"
        Assert.Equal("N", c.Value)
        c.Value = ""
        Assert.Equal(CheckState.Indeterminate, c.CheckState)
        Assert.Equal("", c.Value)
        c.Value = "yes"
        Assert.Equal("", c.Value)
    End Sub

    <Fact>
    Public Sub Editable_FollowsCellReadOnly_ForEveryEditor()
        Dim info As New CellInfo With {.Name = "F", .MappedToField = "F"}
        Assert.True(velvatixCheckBox.CreateCheckBox(info).Editable)
        Assert.True(velvatixButtonEdit.CreateButtonEdit(info).Editable)
        info.IsReadonly = True
        Assert.False(velvatixButtonEdit.CreateButtonEdit(info).Editable)
        Dim combo As New velvatixCombo With {.Editable = False}
        Assert.True(combo.Properties.ReadOnly)
    End Sub

    <Fact>
    Public Sub ObjectFields_KeyFirst_BooleanIsCheckBox()
        ' The key AccntCode must come first among the field infos, and BOFactory must report it as
        ' the only key of NA.
        Dim cells = New ObjectInfoReader(New velvatix.BO.LA.NA).GetSingleFieldInfos
        Assert.Equal("AccntCode", cells(0).Name)
        Assert.Equal(1, cells.Single(Function(c) c.Name = "Suspended").ControlType)
        Assert.Equal({"AccntCode"}, velvatix.BO.BOFactory.GetKeys("velvatix.BO.LA.NA"))
    End Sub
End Class
