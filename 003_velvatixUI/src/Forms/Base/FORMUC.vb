Imports velvatix.BO

''' <summary>
''' The part that hosts a generated form (a UserForm): the command's default parameter is the form code (PBF); the
''' form's buttons and lookups run their URL commands through this part.
''' </summary>
Public Class FORMUC
    Inherits UCBase

    Protected _form As Forms.UserForm

    Public Sub New(args As velvatixCmdArgs)
        MyBase.New(args)
    End Sub

    ''' <summary>Puts the form into the part and builds it.</summary>
    Public Sub HostForm(form As Forms.UserForm)
        _form = form
        _form.Dock = DockStyle.Fill
        Controls.Add(_form)
        _form.RenderUserForm()
    End Sub

    ''' <summary>Runs the URL command with the form's values (and the given ones) as its arguments.</summary>
    Public Sub PrepareAndRunCommand(url As String, dict As Dictionary(Of String, String))
        Dim dic = If(dict, New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase))
        If _form IsNot Nothing Then
            For Each kv In _form.GetFormVariables()
                If Not dic.ContainsKey(kv.Key) Then dic(kv.Key) = Convert.ToString(kv.Value)
            Next
        End If
        RunURLCommand(velvatixCmdArgs.NewArgsFromURLLink(url.DecorateWithDictionary(dic)))
    End Sub

    Public Overrides Sub SaveLayout()
        _form?.SaveLayout()
    End Sub
End Class

''' <summary>A dialog to set the appearance of a grid column (the conditional formatting's style) in a property grid.</summary>
Public Class ConditionsEditor
    Inherits PropertiesDialog

    Public Sub New(column As DevExpress.XtraGrid.Columns.GridColumn, owner As Form)
        MyBase.New(column.AppearanceCell, String.Format("{0}: {1}", SatResourceProxy.ResStr("Cell Format"), column.GetCaption()))
        If owner IsNot Nothing Then Me.Owner = owner
    End Sub
End Class

''' <summary>A dialog to set the cell format of a pivot field in a property grid.</summary>
Public Class frmStyleConditions
    Inherits PropertiesDialog

    Public Sub New(field As Object)
        MyBase.New(field, SatResourceProxy.ResStr("Conditional Format"))
    End Sub
End Class

''' <summary>Reads the clipboard's text (tab-separated rows, the first one the column names) into a table.</summary>
Public NotInheritable Class MyClipboard
    Private Sub New()
    End Sub

    Public Shared Function ReadClipboard() As DataTable
        Dim dt As New DataTable("Clipboard")
        If Not Clipboard.ContainsText() Then Return dt
        Dim lines = Clipboard.GetText().Split({vbCrLf, vbLf}, StringSplitOptions.RemoveEmptyEntries)
        If lines.Length = 0 Then Return dt
        For Each h In lines(0).Split(CChar(vbTab))
            dt.Columns.Add(If(dt.Columns.Contains(h) OrElse h = "", "C" & dt.Columns.Count, h))
        Next
        For Each l In lines.Skip(1)
            Dim cells = l.Split(CChar(vbTab))
            dt.Rows.Add(cells.Take(dt.Columns.Count).Cast(Of Object)().ToArray())
        Next
        Return dt
    End Function
End Class
