''' <summary>
''' Dialog that lets the user choose a data source, either a file path or the clipboard contents,
''' and reports the choice through DialogResult. Both buttons go through RouteCommand, which fills
''' _fileName or _dt and then sets OK. Callers should read whichever field was filled. Errors are
''' logged and shown in msg.
''' </summary>
Public Class AskDataSource
    ''' <summary>
    ''' Stays empty when the clipboard is chosen, just as _dt stays Nothing when a file is chosen.
    ''' </summary>
    Public _fileName As String = String.Empty
    Public _dt As DataTable

    Private Sub AskDataSource_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            DialogResult = Windows.Forms.DialogResult.Cancel
        End If
    End Sub

    Private Sub GetUserInput_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        ' Skips the resource lookup while the form is shown in the designer.
        If DesignMode Then Return
        Icon = Helper.SatResourceProxy.ResIco("miniFile")
    End Sub

    Private Sub RouteCommand(cmd As String)
        Try
            Select Case cmd
                Case btnReadFile.Name
                    ' A missing path leaves the dialog open and shows the message instead.
                    If My.Computer.FileSystem.FileExists(txtImportFile.Text) Then
                        _fileName = txtImportFile.Text
                        DialogResult = Windows.Forms.DialogResult.OK
                    Else
                        msg.Text = Helper.SatResourceProxy.ResStr("File doesn't exists")
                    End If
                Case btnReadClipboard.Name
                    ' If the read throws, DialogResult is never set, so the dialog stays open.
                    _dt = MyClipboard.ReadClipboard()
                    DialogResult = Windows.Forms.DialogResult.OK
            End Select
        Catch ex As Exception
            Helper.TextLogger.Log(ex)
            msg.Text = ex.Message
        End Try
    End Sub

    Private Sub btnSelectFile_Click(sender As System.Object, e As System.EventArgs) Handles btnReadFile.Click
        RouteCommand(btnReadFile.Name)
    End Sub

    Private Sub btnReadClipboard_Click(sender As System.Object, e As System.EventArgs) Handles btnReadClipboard.Click
        RouteCommand(btnReadClipboard.Name)
    End Sub

    Private Sub msg_Click(sender As System.Object, e As System.EventArgs) Handles msg.Click
        MsgBox.ShowError(msg.Text)
    End Sub

    Private Sub UrlLink_OpenLink(sender As System.Object, e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles UrlLink.ButtonClick
        Using ofd As New OpenFileDialog
            ofd.CheckFileExists = True
            ofd.DefaultExt = ".xls"
            ofd.Filter = "Excel Files (xls,xlsx)|*.xls;*.xlsx|Xml file (*.xml)|*.xml|All files (*.*)|*.*"
            If ofd.ShowDialog() = Windows.Forms.DialogResult.OK Then
                ' Only fills the text box; the file is accepted when Read File is clicked.
                txtImportFile.Text = ofd.FileName
            End If
        End Using
    End Sub

End Class
