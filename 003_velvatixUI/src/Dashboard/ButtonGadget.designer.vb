Imports DevExpress.XtraEditors.Controls
Namespace Dashboard
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ButtonGadget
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
        Me.SimpleButton1 = New DevExpress.XtraEditors.SimpleButton()
        CType(Me.GadgetRootPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GadgetRootPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'GadgetRootPanel
        '
        Me.GadgetRootPanel.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.GadgetRootPanel.Appearance.Options.UseBackColor = True
        Me.GadgetRootPanel.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.GadgetRootPanel.Controls.Add(Me.SimpleButton1)
        Me.GadgetRootPanel.Size = New System.Drawing.Size(261, 40)
        '
        'SimpleButton1
        '
        Me.SimpleButton1.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.UltraFlat
        Me.SimpleButton1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SimpleButton1.Location = New System.Drawing.Point(0, 0)
        Me.SimpleButton1.Name = "SimpleButton1"
        Me.SimpleButton1.Size = New System.Drawing.Size(261, 40)
        Me.SimpleButton1.TabIndex = 0
        Me.SimpleButton1.Text = "Button"
        '
        'Appearance
        '
        Me.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.Appearance.Options.UseBackColor = True
        '
        'ButtonGadget
        '
        Me.Name = "ButtonGadget"
        Me.Size = New System.Drawing.Size(261, 40)
        CType(Me.GadgetRootPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GadgetRootPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents SimpleButton1 As DevExpress.XtraEditors.SimpleButton
End Class

End Namespace
