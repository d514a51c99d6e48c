Namespace Dashboard
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class ExcelGadget
    Inherits velvatix.UI.Dashboard.UCGadget

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.WebBrowser1 = New System.Windows.Forms.WebBrowser()
        Me.mnuBrowser = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.cmnPrint = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.cmnReport = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmnExcel = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmnSaveAsPdf = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmnSendEmail = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmnDesign = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.cmnZoomIn = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmnZoomOut = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmnOriginal = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        CType(Me.GadgetRootPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GadgetRootPanel.SuspendLayout()
        Me.mnuBrowser.SuspendLayout()
        Me.SuspendLayout()
        '
        'GadgetRootPanel
        '
        Me.GadgetRootPanel.Controls.Add(Me.WebBrowser1)
        Me.GadgetRootPanel.Size = New System.Drawing.Size(707, 404)
        '
        'WebBrowser1
        '
        Me.WebBrowser1.ContextMenuStrip = Me.mnuBrowser
        Me.WebBrowser1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WebBrowser1.IsWebBrowserContextMenuEnabled = False
        Me.WebBrowser1.Location = New System.Drawing.Point(2, 2)
        Me.WebBrowser1.MinimumSize = New System.Drawing.Size(20, 20)
        Me.WebBrowser1.Name = "WebBrowser1"
        Me.WebBrowser1.Size = New System.Drawing.Size(703, 400)
        Me.WebBrowser1.TabIndex = 0
        '
        'mnuBrowser
        '
        Me.mnuBrowser.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.mnuBrowser.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cmnPrint, Me.ToolStripSeparator2, Me.cmnReport, Me.cmnExcel, Me.cmnSaveAsPdf, Me.cmnSendEmail, Me.cmnDesign, Me.ToolStripSeparator1, Me.cmnZoomIn, Me.cmnZoomOut, Me.cmnOriginal, Me.ToolStripSeparator3})
        Me.mnuBrowser.Name = "mnuBrowser"
        Me.mnuBrowser.Size = New System.Drawing.Size(133, 220)
        '
        'cmnPrint
        '
        Me.cmnPrint.Name = "cmnPrint"
        Me.cmnPrint.Size = New System.Drawing.Size(132, 22)
        Me.cmnPrint.Text = "Print"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(129, 6)
        '
        'cmnReport
        '
        Me.cmnReport.Name = "cmnReport"
        Me.cmnReport.Size = New System.Drawing.Size(132, 22)
        Me.cmnReport.Text = "Report"
        '
        'cmnExcel
        '
        Me.cmnExcel.Name = "cmnExcel"
        Me.cmnExcel.Size = New System.Drawing.Size(132, 22)
        Me.cmnExcel.Text = "To Excel"
        '
        'cmnSaveAsPdf
        '
        Me.cmnSaveAsPdf.Name = "cmnSaveAsPdf"
        Me.cmnSaveAsPdf.Size = New System.Drawing.Size(132, 22)
        Me.cmnSaveAsPdf.Text = "To Pdf"
        '
        'cmnSendEmail
        '
        Me.cmnSendEmail.Name = "cmnSendEmail"
        Me.cmnSendEmail.Size = New System.Drawing.Size(132, 22)
        Me.cmnSendEmail.Text = "Send Email"
        '
        'cmnDesign
        '
        Me.cmnDesign.Name = "cmnDesign"
        Me.cmnDesign.Size = New System.Drawing.Size(132, 22)
        Me.cmnDesign.Text = "Design"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(129, 6)
        '
        'cmnZoomIn
        '
        Me.cmnZoomIn.Name = "cmnZoomIn"
        Me.cmnZoomIn.Size = New System.Drawing.Size(132, 22)
        Me.cmnZoomIn.Text = "Zoom In"
        '
        'cmnZoomOut
        '
        Me.cmnZoomOut.Name = "cmnZoomOut"
        Me.cmnZoomOut.Size = New System.Drawing.Size(132, 22)
        Me.cmnZoomOut.Text = "Zoom Out"
        '
        'cmnOriginal
        '
        Me.cmnOriginal.Name = "cmnOriginal"
        Me.cmnOriginal.Size = New System.Drawing.Size(132, 22)
        Me.cmnOriginal.Text = "Original"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(129, 6)
        '
        'ExcelGadget
        '
        Me.Name = "ExcelGadget"
        Me.Size = New System.Drawing.Size(707, 404)
        Me.Controls.SetChildIndex(Me.GadgetRootPanel, 0)
        CType(Me.GadgetRootPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GadgetRootPanel.ResumeLayout(False)
        Me.mnuBrowser.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents WebBrowser1 As System.Windows.Forms.WebBrowser
    Friend WithEvents mnuBrowser As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents cmnPrint As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents cmnReport As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmnExcel As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmnSaveAsPdf As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmnSendEmail As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmnDesign As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents cmnZoomIn As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmnZoomOut As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmnOriginal As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator

End Class
End Namespace
