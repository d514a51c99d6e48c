Imports velvatix.UI.Extensions
Imports velvatix.Helper

Partial Public Class ValueSelector

    ''' <summary>
    ''' The selector's commands: Select takes the focused row (code, description, id, index, object) and closes with OK;
    ''' Exit closes with Cancel; Refresh reloads the list after invalidating its cache; NoFilter clears the find text;
    ''' Create opens the list's part to create a new item (the new item is taken when that window closes).
    ''' </summary>
    Protected Overridable Sub RouteCommand(ByVal cmd As String)
        Select Case cmd
            Case "Select"
                Dim row = GridView1.GetFocusedRow()
                If row Is Nothing Then Return
                RetObj = row
                RetIndex = GridView1.FocusedRowHandle
                If TypeOf row Is IInfo Then
                    Code = CType(row, IInfo).Code
                    Description = CType(row, IInfo).Description
                ElseIf TypeOf row Is DataRowView Then
                    Dim drv = CType(row, DataRowView)
                    Code = Convert.ToString(drv(0))
                    Description = If(drv.Row.Table.Columns.Count > 1, Convert.ToString(drv(1)), String.Empty)
                Else
                    Code = row.ToString().TakeCodeFromID()
                    Description = row.ToString()
                End If
                LookUp = Code
                ReturnID = row.ToString()
                DialogResult = DialogResult.OK
            Case "Exit"
                DialogResult = DialogResult.Cancel
            Case "Refresh"
                _invalidateSub?.Invoke()
                GridEX1.RefreshDataSource()
            Case "NoFilter"
                GridView1.FindFilterText = String.Empty
                GridView1.StartFinding()
            Case "Create"
                If String.IsNullOrEmpty(InfoListShortCommand) Then Return
                Dim args As New velvatixCmdArgs(InfoListShortCommand, _commandParam) With {._Action = "Create", .IsUCPart = True}
                UCBaseHostingForm.LaunchDialog(args, AddressOf CreateNewDialog_Closing)
        End Select
    End Sub

End Class
