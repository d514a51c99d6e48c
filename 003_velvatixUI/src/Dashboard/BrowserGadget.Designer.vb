Imports velvatix.BO
Imports velvatix.BO.Gadget

Namespace Dashboard
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BrowserGadget
    Inherits UCGadget

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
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
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.WebBrowser1 = New System.Windows.Forms.WebBrowser()
        CType(Me.GadgetRootPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GadgetRootPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'GadgetRootPanel
        '
        Me.GadgetRootPanel.Controls.Add(Me.WebBrowser1)
        Me.GadgetRootPanel.Size = New System.Drawing.Size(402, 319)
        '
        'WebBrowser1
        '
        Me.WebBrowser1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WebBrowser1.Location = New System.Drawing.Point(2, 2)
        Me.WebBrowser1.MinimumSize = New System.Drawing.Size(20, 20)
        Me.WebBrowser1.Name = "WebBrowser1"
        Me.WebBrowser1.Size = New System.Drawing.Size(398, 315)
        Me.WebBrowser1.TabIndex = 0
        Me.WebBrowser1.Url = New System.Uri("http://www.gadget-home.example", System.UriKind.Absolute)
        '
        'BrowserGadget
        '
        Me.Name = "BrowserGadget"
        Me.Size = New System.Drawing.Size(402, 319)
        CType(Me.GadgetRootPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GadgetRootPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents WebBrowser1 As System.Windows.Forms.WebBrowser

End Class
End Namespace
