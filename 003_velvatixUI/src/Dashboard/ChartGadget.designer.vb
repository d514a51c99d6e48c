Namespace Dashboard
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ChartGadget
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
        Me.ChartControl1 = New DevExpress.XtraCharts.ChartControl()
        CType(Me.GadgetRootPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GadgetRootPanel.SuspendLayout()
        CType(Me.ChartControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GadgetRootPanel
        '
        Me.GadgetRootPanel.Controls.Add(Me.ChartControl1)
        Me.GadgetRootPanel.Size = New System.Drawing.Size(464, 381)
        '
        'ChartControl1
        '
        Me.ChartControl1.BorderOptions.Visibility = DevExpress.Utils.DefaultBoolean.[False]
        Me.ChartControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ChartControl1.Location = New System.Drawing.Point(2, 2)
        Me.ChartControl1.Name = "ChartControl1"
        Me.ChartControl1.PaletteName = "Paper"
        Me.ChartControl1.SeriesSerializable = New DevExpress.XtraCharts.Series(-1) {}
        Me.ChartControl1.Size = New System.Drawing.Size(460, 377)
        Me.ChartControl1.TabIndex = 0
        '
        'ChartGadget
        '
        Me.Name = "ChartGadget"
        Me.Size = New System.Drawing.Size(464, 381)
        CType(Me.GadgetRootPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GadgetRootPanel.ResumeLayout(False)
        CType(Me.ChartControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ChartControl1 As DevExpress.XtraCharts.ChartControl

End Class
End Namespace
