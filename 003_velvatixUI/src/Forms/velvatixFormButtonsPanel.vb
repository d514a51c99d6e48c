' Saves and loads a form's layout from this customization panel: each handler walks up from the
' owner control to the enclosing UserForm, then writes its layout XML to a timestamped file or
' parses a chosen file back into it, reporting any exception through AlertError.
Imports System.Xml.Linq
Imports DevExpress.XtraLayout.Customization.Controls
Imports velvatix.UI.Extensions
Imports velvatix.Helper
Imports velvatix.Helper.Context

Namespace Forms
Public Class velvatixFormButtonsPanel
    Inherits ButtonsPanel
    Protected Overrides Sub OnSaveLayoutButtonClick(sender As Object, e As EventArgs)
        Try
            Dim ctl As Control = OwnerControl
            Dim pDlg As UserForm
            pDlg = ctl.GetParent(Of UserForm)
            Dim pParent As UCBase = pDlg.GetParent(Of UCBase)
            If Not pDlg Is Nothing Then
                ' Combining the current BE code, form code and time gives saves made at different
                ' times distinct .flo names.
                Dim name As String = FileRepository.FullLayoutFileName(String.Format("Form_{0}_{1}_{2}.flo", velvatixContext.CurrentBECode, pDlg.GetFormCode, Now.ToDateTimeString))
                Dim doc As XElement = pDlg.SaveLayout_Form_ToXML()
                ' False overwrites rather than appends if the file already exists.
                My.Computer.FileSystem.WriteAllText(name, doc.ToString, False)
                pParent.Alert(velvatixCmdArgs.NewFileAlert(name))
            Else

            End If
        Catch ex As Exception
            Me.AlertError(ex)
        End Try
    End Sub
    Protected Overrides Sub OnLoadLayoutButtonClick(sender As Object, e As EventArgs)
        Try
            Dim path As String = FileName.AskImportFileName(
                "Form layout file", "*.flo|Layout|*.layout",
                SatResourceProxy.ResStr("Select form layout file"),
                FileRepository.GetLayOutFolder & "\layout.xml")
            ' An empty or null path leaves the layout untouched.
            If Not String.IsNullOrEmpty(path) Then
                Dim ctl As Control = OwnerControl
                Dim pDlg As UserForm
                pDlg = ctl.GetParent(Of UserForm)
                If Not pDlg Is Nothing Then
                    Dim content As String = My.Computer.FileSystem.ReadAllText(path)
                    ' Malformed XML throws here, so the Catch reports it before the layout
                    ' changes.
                    Dim xml As XElement = XElement.Parse(content)
                    pDlg.RestoreLayout_Form_FromXML(xml)
                Else

                End If
            End If
        Catch ex As Exception
            Me.AlertError(ex)
        End Try
    End Sub
End Class
End Namespace
