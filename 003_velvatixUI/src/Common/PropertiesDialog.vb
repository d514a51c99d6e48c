''' <summary>A modal dialog with a property grid over one object (grid columns, pivot fields, gadgets...).</summary>
Public Class PropertiesDialog
    Inherits Form

    Private ReadOnly _grid As New PropertyGrid With {.Dock = DockStyle.Fill}

    Public Sub New(obj As Object, caption As String)
        Text = caption
        StartPosition = FormStartPosition.CenterParent
        Size = New Size(420, 560)
        MinimizeBox = False
        MaximizeBox = False
        ShowInTaskbar = False
        _grid.SelectedObject = obj
        Controls.Add(_grid)
        Dim ok As New Button With {.Text = SatResourceProxy.ResStr("OK"), .DialogResult = DialogResult.OK, .Dock = DockStyle.Bottom}
        Controls.Add(ok)
        AcceptButton = ok
    End Sub

    ''' <summary>Shows the properties of obj; changes apply at once.</summary>
    Public Shared Function ShowPropertiesOf(obj As Object, caption As String) As DialogResult
        If obj Is Nothing Then Return DialogResult.None
        Using dlg As New PropertiesDialog(obj, caption)
            Return dlg.ShowDialog(Form.ActiveForm)
        End Using
    End Function
End Class
