<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AskDataSource
	Inherits DevExpress.XtraEditors.XtraForm

	'Form overrides dispose to clean up the component list.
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

	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.  
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> _
	Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(AskDataSource))
        Dim SerializableAppearanceObject1 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Me.KryptonPanel1 = New DevExpress.XtraEditors.PanelControl()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.msg = New System.Windows.Forms.ToolStripStatusLabel()
        Me.txtImportFile = New DevExpress.XtraEditors.MemoEdit()
        Me.lbImport = New DevExpress.XtraEditors.LabelControl()
        Me.btnReadFile = New DevExpress.XtraEditors.SimpleButton()
        Me.btnReadClipboard = New DevExpress.XtraEditors.SimpleButton()
        Me.UrlLink = New DevExpress.XtraEditors.HyperLinkEdit()
        CType(Me.KryptonPanel1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.KryptonPanel1.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        CType(Me.txtImportFile.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.UrlLink.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'KryptonPanel1
        '
        Me.KryptonPanel1.Controls.Add(Me.UrlLink)
        Me.KryptonPanel1.Controls.Add(Me.StatusStrip1)
        Me.KryptonPanel1.Controls.Add(Me.txtImportFile)
        Me.KryptonPanel1.Controls.Add(Me.lbImport)
        Me.KryptonPanel1.Controls.Add(Me.btnReadFile)
        Me.KryptonPanel1.Controls.Add(Me.btnReadClipboard)
        Me.KryptonPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.KryptonPanel1.Location = New System.Drawing.Point(0, 0)
        Me.KryptonPanel1.Name = "KryptonPanel1"
        Me.KryptonPanel1.Size = New System.Drawing.Size(674, 119)
        Me.KryptonPanel1.TabIndex = 0
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Font = New System.Drawing.Font("Segoe UI", 8.25!)
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.msg})
        Me.StatusStrip1.Location = New System.Drawing.Point(2, 95)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Padding = New System.Windows.Forms.Padding(1, 0, 10, 0)
        Me.StatusStrip1.RenderMode = System.Windows.Forms.ToolStripRenderMode.ManagerRenderMode
        Me.StatusStrip1.Size = New System.Drawing.Size(670, 22)
        Me.StatusStrip1.TabIndex = 9
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'msg
        '
        Me.msg.Name = "msg"
        Me.msg.Size = New System.Drawing.Size(16, 17)
        Me.msg.Text = "..."
        '
        'txtImportFile
        '
        Me.txtImportFile.Location = New System.Drawing.Point(10, 25)
        Me.txtImportFile.Name = "txtImportFile"
        Me.txtImportFile.Size = New System.Drawing.Size(472, 54)
        Me.txtImportFile.TabIndex = 0
        Me.txtImportFile.Tag = ""
        Me.txtImportFile.UseOptimizedRendering = True
        '
        'lbImport
        '
        Me.lbImport.Location = New System.Drawing.Point(10, 11)
        Me.lbImport.Name = "lbImport"
        Me.lbImport.Size = New System.Drawing.Size(57, 13)
        Me.lbImport.TabIndex = 8
        Me.lbImport.Text = "Import from"
        '
        'btnReadFile
        '
        Me.btnReadFile.Location = New System.Drawing.Point(553, 11)
        Me.btnReadFile.Name = "btnReadFile"
        Me.btnReadFile.Size = New System.Drawing.Size(104, 31)
        Me.btnReadFile.TabIndex = 1
        Me.btnReadFile.Text = "Read File"
        '
        'btnReadClipboard
        '
        Me.btnReadClipboard.Location = New System.Drawing.Point(553, 48)
        Me.btnReadClipboard.Name = "btnReadClipboard"
        Me.btnReadClipboard.Size = New System.Drawing.Size(104, 31)
        Me.btnReadClipboard.TabIndex = 2
        Me.btnReadClipboard.Text = "Read Clipboard"
        '
        'UrlLink
        '
        Me.UrlLink.Location = New System.Drawing.Point(488, 24)
        Me.UrlLink.Name = "UrlLink"
        Me.UrlLink.Properties.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.UrlLink.Properties.Appearance.Options.UseBackColor = True
        Me.UrlLink.Properties.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.UrlLink.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Glyph, "", -1, True, True, True, DevExpress.XtraEditors.ImageLocation.MiddleCenter, CType(resources.GetObject("UrlLink.Properties.Buttons"), System.Drawing.Image), New DevExpress.Utils.KeyShortcut(System.Windows.Forms.Keys.None), SerializableAppearanceObject1, "", Nothing, Nothing, True)})
        Me.UrlLink.Properties.ButtonsStyle = DevExpress.XtraEditors.Controls.BorderStyles.UltraFlat
        Me.UrlLink.Size = New System.Drawing.Size(35, 20)
        Me.UrlLink.TabIndex = 10
        '
        'AskDataSource
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(674, 119)
        Me.Controls.Add(Me.KryptonPanel1)
        Me.KeyPreview = True
        Me.Name = "AskDataSource"
        Me.Text = "Select Data Source"
        CType(Me.KryptonPanel1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.KryptonPanel1.ResumeLayout(False)
        Me.KryptonPanel1.PerformLayout()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        CType(Me.txtImportFile.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.UrlLink.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents KryptonPanel1 As DevExpress.XtraEditors.PanelControl
    Friend WithEvents btnReadClipboard As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnReadFile As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents lbImport As DevExpress.XtraEditors.LabelControl
    Friend WithEvents txtImportFile As DevExpress.XtraEditors.MemoEdit
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents msg As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents UrlLink As DevExpress.XtraEditors.HyperLinkEdit
End Class
