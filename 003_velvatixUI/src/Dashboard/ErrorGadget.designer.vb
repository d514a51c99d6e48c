Namespace Dashboard
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ErrorGadget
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
        Me.TextBox2 = New System.Windows.Forms.TextBox()
        CType(Me.GadgetRootPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GadgetRootPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'GadgetRootPanel
        '
        Me.GadgetRootPanel.Controls.Add(Me.TextBox2)
        '
        'TextBox2
        '
        Me.TextBox2.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TextBox2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TextBox2.Location = New System.Drawing.Point(2, 2)
        Me.TextBox2.Multiline = True
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.ReadOnly = True
        Me.TextBox2.Size = New System.Drawing.Size(325, 277)
        Me.TextBox2.TabIndex = 0
        '
        'ErrorGadget
        '
        Me.Name = "ErrorGadget"
        CType(Me.GadgetRootPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GadgetRootPanel.ResumeLayout(False)
        Me.GadgetRootPanel.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TextBox2 As TextBox
End Class
End Namespace
