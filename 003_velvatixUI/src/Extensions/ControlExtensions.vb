' Extension helpers for WinForms controls. They find the enclosing gadget and send errors to a
' hosting user control or a message box. They also open a print preview for a printable component,
' with settings kept per identifier. Printing works in order: work out an identifier, load saved
' link settings from a local file or the repository, and load printer settings. It then builds the
' document and shows the preview. After the preview it writes both settings back, so changes made
' there carry over to the next print.
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraEditors
Imports DevExpress.XtraCharts
Imports velvatix.Helper
Imports velvatix.Helper.Context
Imports DevExpress.XtraPivotGrid
Imports DevExpress.XtraVerticalGrid
Imports System.Windows.Forms
Imports System.Drawing.Drawing2D
Imports velvatix.BO
Imports DevExpress.XtraScheduler
Imports velvatix.UI.Extensions
Imports velvatix.UI.Forms
Imports velvatix.UI.Dashboard
Imports System.Runtime.CompilerServices
Imports DevExpress.XtraPrinting
Imports DevExpress.XtraPrintingLinks
Imports DevExpress.XtraCharts.Native

Namespace Extensions
Public Module ControlExtensions
    ''' <summary>
    ''' Walks up the parent chain recursively. Example: a button in a panel in a gadget fails both
    ''' checks, so the search repeats on the panel, whose parent is the gadget. It returns Nothing
    ''' once a control with no parent is reached.
    ''' </summary>
    <Extension()> _
    Public Function MyGadget(ByVal Ctrl As Control) As IGadget
        If TypeOf Ctrl Is IGadget Then Return Ctrl
        If Ctrl.Parent Is Nothing Then Return Nothing
        If TypeOf Ctrl.Parent Is IGadget Then
            Return Ctrl.Parent
        Else
            Return MyGadget(Ctrl.Parent)
        End If
    End Function

    ''' <summary>
    ''' The error goes to the nearest enclosing UCBase when one is found, otherwise to an error
    ''' message box.
    ''' </summary>
    <Extension()> _
    Public Sub AlertError(Ctrl As Control, ex As Exception)
        Dim vParent As UCBase = Ctrl.GetParent(Of UCBase)()
        If vParent IsNot Nothing Then
            vParent.SendMsg(ex)
        Else
            MsgBox.ShowError(ex)
        End If
    End Sub

    ''' <summary>
    ''' Without an enclosing UCBase, the formatted text is shown through MsgBox.Confirm.
    ''' </summary>
    <Extension()> _
    Public Sub AlertError(Ctrl As Control, FormatString As String, ParamArray params As Object())
        Dim vParent As UCBase = Ctrl.GetParent(Of UCBase)()
        If vParent IsNot Nothing Then
            vParent.SendMsg(FormatString, params)
        Else
            MsgBox.Confirm(FormatString, params)
        End If
    End Sub

    <Extension()> _
    Public Sub PrintControl(ctr As IPrintable, Optional PrintSettingsId As String = "")

        Try
            ' Without an explicit id, it tries the enclosing form's code, then the gadget's code
            ' (falling back to its _template), then the control's name. A component that is not a
            ' Control leaves the id empty.
            If (String.IsNullOrEmpty(PrintSettingsId)) Then
                Dim vCtrl As Control = TryCast(ctr, Control)
                If vCtrl IsNot Nothing Then
                    Dim vForm As UserForm = vCtrl.GetParent(Of UserForm)()
                    If vForm IsNot Nothing Then
                        PrintSettingsId = vForm.GetFormCode
                    Else
                        Dim vgadg As UCGadget = vCtrl.GetParent(Of UCGadget)()
                        If vgadg IsNot Nothing Then
                            PrintSettingsId = vgadg.GadgetCode.Nz(vgadg._template)
                        Else
                            PrintSettingsId = vCtrl.Name
                        End If
                    End If
                End If
            End If


            ' Two files share the id: "printer_" holds printer settings and "prn_" holds the print
            ' link's settings.
            Dim vPrinterSettingsFileName As String = FileRepository.FullLayoutFileName("printer_" & PrintSettingsId)
            Dim vPrinterControlSettingsFileName As String = FileRepository.FullLayoutFileName("prn_" & PrintSettingsId)

            'Load layout
            Dim vControlSettingsString As String = String.Empty
            ' A local file takes priority. The repository entry under the same id is used only
            ' when that file is absent.
            If My.Computer.FileSystem.FileExists(vPrinterControlSettingsFileName) Then
                vControlSettingsString = My.Computer.FileSystem.ReadAllText(vPrinterControlSettingsFileName)
            Else
                Dim bo As New RFMSCRepository
                vControlSettingsString = bo.LoadFromRepository(PrintSettingsId, False)
            End If

            Using vPrinterLink As New PrintableComponentLink(New DevExpress.XtraPrinting.PrintingSystem())
                With vPrinterLink
                    .Component = ctr
                    Using vPrintTool As New PrintTool(vPrinterLink.PrintingSystemBase)
                        If My.Computer.FileSystem.FileExists(vPrinterSettingsFileName) Then vPrintTool.LoadPrinterSettings(vPrinterSettingsFileName)

                        ' The scale factor is applied only when the document has no
                        ' fit-to-pages-width count (0), so a fit setting is not overridden.
                        Dim vScaleFactor As Single = 1.0F

                        vPrinterLink.RestoreSettingsFromString(vControlSettingsString, vScaleFactor)

                        .CreateDocument()

                        If (.PrintingSystem.Document.AutoFitToPagesWidth = 0) Then
                            .PrintingSystem.Document.ScaleFactor = vScaleFactor
                        End If

                        ' Settings are saved after the preview dialog returns, so changes made in
                        ' the preview are kept.
                        vPrintTool.ShowRibbonPreviewDialog()
                        vPrintTool.SavePrinterSettings(vPrinterSettingsFileName)

                        'Save layout
                        vControlSettingsString = vPrinterLink.SaveSettingsToString
                        ' Overwrites the local link-settings file rather than appending.
                        My.Computer.FileSystem.WriteAllText(vPrinterControlSettingsFileName, vControlSettingsString, False)

#If DEBUG Then
                        Dim bo As New RFMSCRepository
                        bo.SaveToRepository(PrintSettingsId, vControlSettingsString, False)
#Else
                        If velvatixContext.DebugMode OrElse velvatixContext.DesignMode Then
                            Dim bo As New RFMSCRepository
                            bo.SaveToRepository(PrintSettingsId, vControlSettingsString, False)
                        End If
#End If
                    End Using
                End With
            End Using
        Catch ex As Exception
            MsgBox.ShowError(ex)
        End Try
    End Sub

End Module

End Namespace
