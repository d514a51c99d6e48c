Imports DevExpress.XtraEditors

Namespace Dashboard
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UCGadget
    Inherits DevExpress.XtraEditors.XtraUserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer


    Public WithEvents GadgetRootPanel As PanelControl

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.GadgetRootPanel = New DevExpress.XtraEditors.PanelControl
        CType(Me.GadgetRootPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GadgetRootPanel
        '
        Me.GadgetRootPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GadgetRootPanel.Location = New System.Drawing.Point(0, 0)
        Me.GadgetRootPanel.Name = "GadgetRootPanel"
        Me.GadgetRootPanel.Size = New System.Drawing.Size(329, 281)
        Me.GadgetRootPanel.TabIndex = 0
        '
        'UCGadget
        '
        Me.Controls.Add(Me.GadgetRootPanel)
        Me.Name = "UCGadget"
        Me.Size = New System.Drawing.Size(329, 281)
        CType(Me.GadgetRootPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
