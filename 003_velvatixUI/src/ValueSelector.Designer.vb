<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ValueSelector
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
        Dim GridLevelNode1 As DevExpress.XtraGrid.GridLevelNode = New DevExpress.XtraGrid.GridLevelNode()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ValueSelector))
        Me.ConfirmPanel = New DevExpress.XtraEditors.PanelControl()
        Me.btnOK = New DevExpress.XtraEditors.SimpleButton()
        Me.btnRefresh = New DevExpress.XtraEditors.SimpleButton()
        Me.btnCancel = New DevExpress.XtraEditors.SimpleButton()
        Me.GridEX1 = New DevExpress.XtraGrid.GridControl()
        Me.GridView1 = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.btnHierarchy = New DevExpress.XtraEditors.SimpleButton()
        CType(Me.ConfirmPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ConfirmPanel.SuspendLayout()
        CType(Me.GridEX1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ConfirmPanel
        '
        Me.ConfirmPanel.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.ConfirmPanel.Appearance.Options.UseBackColor = True
        Me.ConfirmPanel.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.ConfirmPanel.Controls.Add(Me.btnOK)
        Me.ConfirmPanel.Controls.Add(Me.btnRefresh)
        Me.ConfirmPanel.Controls.Add(Me.btnCancel)
        Me.ConfirmPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ConfirmPanel.Location = New System.Drawing.Point(0, 323)
        Me.ConfirmPanel.Name = "ConfirmPanel"
        Me.ConfirmPanel.Padding = New System.Windows.Forms.Padding(3)
        Me.ConfirmPanel.Size = New System.Drawing.Size(792, 37)
        Me.ConfirmPanel.TabIndex = 1
        '
        'btnOK
        '
        Me.btnOK.AllowGlyphSkinning = DevExpress.Utils.DefaultBoolean.[False]
        Me.btnOK.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnOK.Location = New System.Drawing.Point(609, 3)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(90, 31)
        Me.btnOK.TabIndex = 1
        Me.btnOK.Text = "&OK"
        '
        'btnRefresh
        '
        Me.btnRefresh.Dock = System.Windows.Forms.DockStyle.Left
        Me.btnRefresh.Location = New System.Drawing.Point(3, 3)
        Me.btnRefresh.Name = "btnRefresh"
        Me.btnRefresh.Size = New System.Drawing.Size(119, 31)
        Me.btnRefresh.TabIndex = 7
        Me.btnRefresh.Text = "&Refresh"
        '
        'btnCancel
        '
        Me.btnCancel.AllowGlyphSkinning = DevExpress.Utils.DefaultBoolean.[False]
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnCancel.Location = New System.Drawing.Point(699, 3)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(90, 31)
        Me.btnCancel.TabIndex = 2
        Me.btnCancel.Text = "&Cancel"
        '
        'GridEX1
        '
        Me.GridEX1.Dock = System.Windows.Forms.DockStyle.Fill
        GridLevelNode1.RelationName = "Level1"
        Me.GridEX1.LevelTree.Nodes.AddRange(New DevExpress.XtraGrid.GridLevelNode() {GridLevelNode1})
        Me.GridEX1.Location = New System.Drawing.Point(0, 0)
        Me.GridEX1.MainView = Me.GridView1
        Me.GridEX1.Name = "GridEX1"
        Me.GridEX1.Size = New System.Drawing.Size(792, 323)
        Me.GridEX1.TabIndex = 0
        Me.GridEX1.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.GridView1})
        '
        'GridView1
        '
        Me.GridView1.Appearance.HeaderPanel.Image = CType(resources.GetObject("GridView1.Appearance.HeaderPanel.Image"), System.Drawing.Image)
        Me.GridView1.Appearance.HeaderPanel.Options.UseImage = True
        Me.GridView1.GridControl = Me.GridEX1
        Me.GridView1.Name = "GridView1"
        '
        'btnHierarchy
        '
        Me.btnHierarchy.Location = New System.Drawing.Point(0, 0)
        Me.btnHierarchy.Name = "btnHierarchy"
        Me.btnHierarchy.Size = New System.Drawing.Size(75, 23)
        Me.btnHierarchy.TabIndex = 0
        Me.btnHierarchy.Text = "Hierarchy"
        '
        'ValueSelector
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(792, 360)
        Me.Controls.Add(Me.GridEX1)
        Me.Controls.Add(Me.ConfirmPanel)
        Me.DoubleBuffered = True
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.KeyPreview = True
        Me.Name = "ValueSelector"
        Me.Text = "Selector"
        CType(Me.ConfirmPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ConfirmPanel.ResumeLayout(False)
        CType(Me.GridEX1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ConfirmPanel As DevExpress.XtraEditors.PanelControl
    Friend WithEvents btnCancel As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnOK As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnRefresh As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents GridEX1 As DevExpress.XtraGrid.GridControl
    Friend WithEvents btnHierarchy As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents GridView1 As DevExpress.XtraGrid.Views.Grid.GridView
End Class
