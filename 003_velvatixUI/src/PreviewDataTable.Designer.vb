<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PreviewDataTable
    Inherits DevExpress.XtraEditors.XtraForm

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
		Me.ListPanel = New DevExpress.XtraEditors.PanelControl()
		Me.btnOK = New DevExpress.XtraEditors.SimpleButton()
		Me.btnCancel = New DevExpress.XtraEditors.SimpleButton()
		Me.GridEX1 = New DevExpress.XtraGrid.GridControl()
		Me.GridView1 = New DevExpress.XtraGrid.Views.Grid.GridView()
		Me.PanelControl1 = New DevExpress.XtraEditors.PanelControl()
		CType(Me.ListPanel, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.ListPanel.SuspendLayout()
		CType(Me.GridEX1, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.GridView1, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.PanelControl1, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.PanelControl1.SuspendLayout()
		Me.SuspendLayout()
		'
		'ListPanel
		'
		Me.ListPanel.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
		Me.ListPanel.Controls.Add(Me.btnOK)
		Me.ListPanel.Controls.Add(Me.btnCancel)
		Me.ListPanel.Dock = System.Windows.Forms.DockStyle.Bottom
		Me.ListPanel.Location = New System.Drawing.Point(0, 340)
		Me.ListPanel.Name = "ListPanel"
		Me.ListPanel.Padding = New System.Windows.Forms.Padding(4)
		Me.ListPanel.Size = New System.Drawing.Size(1021, 34)
		Me.ListPanel.TabIndex = 0
		'
		'btnOK
		'
		Me.btnOK.Dock = System.Windows.Forms.DockStyle.Right
		Me.btnOK.Location = New System.Drawing.Point(795, 4)
		Me.btnOK.Name = "btnOK"
		Me.btnOK.Size = New System.Drawing.Size(112, 26)
		Me.btnOK.TabIndex = 1
		Me.btnOK.Text = "&OK"
		'
		'btnCancel
		'
		Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.btnCancel.Dock = System.Windows.Forms.DockStyle.Right
		Me.btnCancel.Location = New System.Drawing.Point(907, 4)
		Me.btnCancel.Name = "btnCancel"
		Me.btnCancel.Size = New System.Drawing.Size(110, 26)
		Me.btnCancel.TabIndex = 2
		Me.btnCancel.Text = "&Cancel"
		'
		'GridEX1
		'
		Me.GridEX1.Dock = System.Windows.Forms.DockStyle.Fill
		Me.GridEX1.Location = New System.Drawing.Point(2, 2)
		Me.GridEX1.MainView = Me.GridView1
		Me.GridEX1.Name = "GridEX1"
		Me.GridEX1.Size = New System.Drawing.Size(1017, 336)
		Me.GridEX1.TabIndex = 1
		Me.GridEX1.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.GridView1})
		'
		'GridView1
		'
		Me.GridView1.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
		Me.GridView1.GridControl = Me.GridEX1
		Me.GridView1.Name = "GridView1"
		Me.GridView1.OptionsView.RowAutoHeight = True
		Me.GridView1.OptionsView.ShowGroupPanel = False
		Me.GridView1.OptionsView.ShowHorizontalLines = DevExpress.Utils.DefaultBoolean.[True]
		Me.GridView1.OptionsView.ShowIndicator = False
		'
		'PanelControl1
		'
		Me.PanelControl1.Controls.Add(Me.GridEX1)
		Me.PanelControl1.Dock = System.Windows.Forms.DockStyle.Fill
		Me.PanelControl1.Location = New System.Drawing.Point(0, 0)
		Me.PanelControl1.Name = "PanelControl1"
		Me.PanelControl1.Size = New System.Drawing.Size(1021, 340)
		Me.PanelControl1.TabIndex = 2
		'
		'PreviewDataTable
		'
		Me.AcceptButton = Me.btnOK
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.CancelButton = Me.btnCancel
		Me.ClientSize = New System.Drawing.Size(1021, 374)
		Me.Controls.Add(Me.PanelControl1)
		Me.Controls.Add(Me.ListPanel)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
		Me.KeyPreview = True
		Me.Name = "PreviewDataTable"
		Me.Text = "Selector"
		CType(Me.ListPanel, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ListPanel.ResumeLayout(False)
		CType(Me.GridEX1, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.GridView1, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.PanelControl1, System.ComponentModel.ISupportInitialize).EndInit()
		Me.PanelControl1.ResumeLayout(False)
		Me.ResumeLayout(False)

	End Sub
	Friend WithEvents ListPanel As DevExpress.XtraEditors.PanelControl
	Friend WithEvents btnCancel As DevExpress.XtraEditors.SimpleButton
	Friend WithEvents btnOK As DevExpress.XtraEditors.SimpleButton
	Friend WithEvents GridEX1 As DevExpress.XtraGrid.GridControl
	Friend WithEvents GridView1 As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents PanelControl1 As DevExpress.XtraEditors.PanelControl
End Class
