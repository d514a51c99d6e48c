' Overrides the save and load buttons of the layout customization panel so they act on the
' enclosing DDBUC. Saving writes its combined dashboard and gadget layout XML to a new file, and
' loading parses a chosen file, restores that layout and reloads.
Imports DevExpress.XtraLayout.Customization.Controls
Imports DevExpress.XtraLayout
Imports velvatix.Helper
Imports velvatix.Helper.Context
Imports velvatix.UI.Extensions
Imports System.Xml.Linq
Imports velvatix.UI.Dashboard

Public Class velvatixDashboardButtonsPanel
    Inherits DevExpress.XtraLayout.Customization.Controls.ButtonsPanel
    Protected Overrides Sub OnSaveLayoutButtonClick(sender As Object, e As EventArgs)
        Try
            ' The DDBUC is found by walking up from the owner control, and without one the click
            ' does nothing.
            Dim dcParent = CType(Me.OwnerControl, Control).GetParent(Of DDBUC)()
            If dcParent IsNot Nothing Then
                Dim filePath As String = FileRepository.FullLayoutFileName($"DDB_{velvatixContext.CurrentBECode}#{dcParent.MyDDB.DdbPage}_{Now.ToDateTimeString}.dlo")
                Dim layoutXml As XElement = dcParent.SaveLayout_DashboardAndGadgets_ToXml()
                My.Computer.FileSystem.WriteAllText(filePath, layoutXml.ToString, False)
                dcParent.Alert(velvatixCmdArgs.NewFileAlert(filePath))
            End If
        Catch ex As Exception
            ' Errors such as failed writes are shown through AlertError instead of propagating.
            Me.AlertError(ex)
        End Try
    End Sub
    Protected Overrides Sub OnLoadLayoutButtonClick(sender As Object, e As EventArgs)

        Try
            Dim filePath As String
            filePath = FileName.AskImportFileName("Dashboard layout file", "*.dlo|Layout|*.layout", ResStr("Select dashboard file"), FileRepository.GetLayOutFolder() + "\layout.dlo")
            ' A null or empty path skips loading entirely.
            If Not String.IsNullOrEmpty(filePath) Then
                Dim dcParent = CType(Me.OwnerControl, Control).GetParent(Of DDBUC)()
                If dcParent IsNot Nothing Then
                    Dim s = My.Computer.FileSystem.ReadAllText(filePath)
                    ' Malformed XML throws here and is reported by the Catch, so the restore never
                    ' starts.
                    Dim layoutXml As XElement = XElement.Parse(s)
                    dcParent.RestoreLayout_DashboardAndGadget_FromXML(layoutXml)
                    dcParent.ReloadUCPart()
                End If

            End If
        Catch ex As Exception
            Me.AlertError(ex)
        End Try
    End Sub
End Class
