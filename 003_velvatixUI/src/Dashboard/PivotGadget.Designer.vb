Imports DevExpress.XtraEditors
Namespace Dashboard
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PivotGadget
    Inherits UCGadget

    'Form overrides dispose to clean up the component list.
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
        Me._pivot = New DevExpress.XtraPivotGrid.PivotGridControl()
        CType(Me.GadgetRootPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GadgetRootPanel.SuspendLayout()
        CType(Me._pivot, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GadgetRootPanel
        '
        Me.GadgetRootPanel.Controls.Add(Me._pivot)
        Me.GadgetRootPanel.Size = New System.Drawing.Size(673, 385)
        '
        '_pivot
        '
        Me._pivot.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me._pivot.Dock = System.Windows.Forms.DockStyle.Fill
        Me._pivot.Location = New System.Drawing.Point(2, 2)
        Me._pivot.Name = "_pivot"
        Me._pivot.Size = New System.Drawing.Size(669, 381)
        Me._pivot.TabIndex = 0
        '
        'PivotGadget
        '
        Me.Name = "PivotGadget"
        Me.Size = New System.Drawing.Size(673, 385)
        CType(Me.GadgetRootPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GadgetRootPanel.ResumeLayout(False)
        CType(Me._pivot, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents _pivot As DevExpress.XtraPivotGrid.PivotGridControl


End Class
End Namespace
