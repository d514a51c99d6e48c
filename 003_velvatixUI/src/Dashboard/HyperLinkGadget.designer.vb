Namespace Dashboard
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class HyperLinkGadget
    Inherits velvatix.UI.Dashboard.UCGadget

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Control Designer
    Private components As System.ComponentModel.IContainer

    ' NOTE: The following procedure is required by the Component Designer
    ' It can be modified using the Component Designer.  Do not modify it
    ' using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.HyperLinkEdit1 = New DevExpress.XtraEditors.HyperLinkEdit()
        CType(Me.GadgetRootPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GadgetRootPanel.SuspendLayout()
        CType(Me.HyperLinkEdit1.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GadgetRootPanel
        '
        Me.GadgetRootPanel.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.GadgetRootPanel.Appearance.Options.UseBackColor = True
        Me.GadgetRootPanel.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.GadgetRootPanel.Controls.Add(Me.HyperLinkEdit1)
        Me.GadgetRootPanel.Size = New System.Drawing.Size(261, 40)
        '
        'HyperLinkEdit1
        '
        Me.HyperLinkEdit1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.HyperLinkEdit1.EditValue = "Link Text"
        Me.HyperLinkEdit1.Location = New System.Drawing.Point(2, 2)
        Me.HyperLinkEdit1.Name = "HyperLinkEdit1"
        Me.HyperLinkEdit1.Properties.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.HyperLinkEdit1.Properties.Appearance.Font = New System.Drawing.Font("Segoe UI", 12.0!)
        Me.HyperLinkEdit1.Properties.Appearance.Options.UseBackColor = True
        Me.HyperLinkEdit1.Properties.Appearance.Options.UseFont = True
        Me.HyperLinkEdit1.Properties.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.HyperLinkEdit1.Size = New System.Drawing.Size(257, 26)
        Me.HyperLinkEdit1.TabIndex = 0
        '
        'HyperLinkGadget
        '
        Me.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.Appearance.Options.UseBackColor = True
        Me.Name = "HyperLinkGadget"
        Me.Size = New System.Drawing.Size(261, 40)
        CType(Me.GadgetRootPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GadgetRootPanel.ResumeLayout(False)
        CType(Me.HyperLinkEdit1.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents HyperLinkEdit1 As DevExpress.XtraEditors.HyperLinkEdit

End Class
End Namespace
