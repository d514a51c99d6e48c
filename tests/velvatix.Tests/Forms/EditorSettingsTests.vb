Imports velvatix.BO.Forms
Imports velvatix.UI
Imports velvatix.UI.Forms

''' <summary>Editors keep their settings (lookup, new command, max length, check style) through save and restore; a form that cannot render shows ErrorForm.</summary>
Public Class EditorSettingsTests
    <Fact>
    Public Sub ButtonEdit_SettingsRoundTrip()
        ' SaveSettings returns a document that RestoreSettings reads back on a new editor for the
        ' same cell. After SettingsAfterRestoring runs, the lookup code, new command and max
        ' length must match, and the editor must end with two buttons.
        Dim info As New CellInfo With {.Name = "Cur", .MappedToField = "Cur"}
        Dim a = velvatixButtonEdit.CreateButtonEdit(info)
        a.LookupCode = "CUR"
        a.NewCommand = "velvatix.bo.LA.NA"
        a.Properties.MaxLength = 3
        Dim xml = a.SaveSettings()
        Dim b = velvatixButtonEdit.CreateButtonEdit(info)
        b.RestoreSettings(xml)
        b.SettingsAfterRestoring()
        Assert.Equal("CUR", b.LookupCode)
        Assert.Equal("velvatix.bo.LA.NA", b.NewCommand)
        Assert.Equal(3, b.Properties.MaxLength)
        Assert.Equal(2, b.Properties.Buttons.Count)
    End Sub

    <Fact>
    Public Sub CheckBox_SettingsRoundTrip()
        ' For the check box, the caption text and AllowGrayed are carried by SaveSettings and
        ' RestoreSettings alone, with no SettingsAfterRestoring call.
        Dim info As New CellInfo With {.Name = "Flag", .MappedToField = "Flag"}
        Dim a = velvatixCheckBox.CreateCheckBox(info)
        a.Text = "Active"
        a.Properties.AllowGrayed = False
        Dim b = velvatixCheckBox.CreateCheckBox(info)
        b.RestoreSettings(a.SaveSettings())
        Assert.Equal("Active", b.Text)
        Assert.False(b.Properties.AllowGrayed)
    End Sub

    <Fact>
    Public Sub FormThatCannotRender_ShowsErrorForm()
        ' HostForm is given a BOUserForm whose object class is BrokenBO, and reading that object's
        ' field throws. Instead of failing, the form must show an ErrorForm whose FLC holds a
        ' control with the exception message.
        Dim part As New FORMUC(New velvatix.Helper.velvatixCmdArgs("FORMS", "X"))
        Dim f As New BOUserForm(New velvatix.BO.PBFInfo With {.PbfCode = "X", .Descriptn = "Broken", .ObjectClassID = GetType(BrokenBO).FullName})
        part.HostForm(f)
        Dim err = f.Controls.OfType(Of ErrorForm)().Single()
        Assert.Contains(err.FLC.Controls.Cast(Of Control)(), Function(c) c.Text.Contains("no template"))
    End Sub
End Class

''' <summary>An object whose field cannot be read: its form cannot be built.</summary>
Public Class BrokenBO
    ''' <summary>
    ''' The getter throws, so any step that reads Amount to build the form fails. Its message "no
    ''' template" is the text the ErrorForm test looks for.
    ''' </summary>
    Public Property Amount As String
        Get
            Throw New InvalidOperationException("no template")
        End Get
        Set(value As String)
        End Set
    End Property
End Class
