<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TileElementDialog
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
        Dim TileItemElement1 As DevExpress.XtraEditors.TileItemElement = New DevExpress.XtraEditors.TileItemElement()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(TileElementDialog))
        Me.SplitContainerControl1 = New DevExpress.XtraEditors.SplitContainerControl()
        Me.SplitContainerControl2 = New DevExpress.XtraEditors.SplitContainerControl()
        Me.TileControl1 = New DevExpress.XtraEditors.TileControl()
        Me.TileGroup1 = New DevExpress.XtraEditors.TileGroup()
        Me.TileItem1 = New DevExpress.XtraEditors.TileItem()
        Me.PanelControl1 = New DevExpress.XtraEditors.PanelControl()
        Me.LabelControl1 = New DevExpress.XtraEditors.LabelControl()
        Me.DAGTextEdit = New velvatix.UI.Controls.velvatixLookupEdit()
        Me.CommandTextEdit1 = New DevExpress.XtraEditors.TextEdit()
        Me.cbeTileSize = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.TileSizeLabel = New DevExpress.XtraEditors.LabelControl()
        Me.DAGLabel = New DevExpress.XtraEditors.LabelControl()
        Me.BackGroundLabel = New DevExpress.XtraEditors.LabelControl()
        Me.BackGroundColorEdit1 = New DevExpress.XtraEditors.ColorEdit()
        Me.ListBox1 = New System.Windows.Forms.ListBox()
        Me.labElement = New DevExpress.XtraEditors.LabelControl()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.btnOpen = New DevExpress.XtraEditors.SimpleButton()
        Me.btnSave = New DevExpress.XtraEditors.SimpleButton()
        Me.btnRemove = New DevExpress.XtraEditors.SimpleButton()
        Me.btnAdd = New DevExpress.XtraEditors.SimpleButton()
        Me.btnSaveAs = New DevExpress.XtraEditors.SimpleButton()
        Me.PropertyGridControl1 = New DevExpress.XtraVerticalGrid.PropertyGridControl()
        CType(Me.SplitContainerControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainerControl1.SuspendLayout()
        CType(Me.SplitContainerControl2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainerControl2.SuspendLayout()
        CType(Me.PanelControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelControl1.SuspendLayout()
        CType(Me.DAGTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CommandTextEdit1.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbeTileSize.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BackGroundColorEdit1.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        CType(Me.PropertyGridControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'SplitContainerControl1
        '
        Me.SplitContainerControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainerControl1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainerControl1.Name = "SplitContainerControl1"
        '
        'SplitContainerControl1.Panel1
        '
        Me.SplitContainerControl1.Panel1.Controls.Add(Me.SplitContainerControl2)
        Me.SplitContainerControl1.Panel1.Padding = New System.Windows.Forms.Padding(3)
        Me.SplitContainerControl1.Panel1.Text = "Panel1"
        '
        'SplitContainerControl1.Panel2
        '
        Me.SplitContainerControl1.Panel2.Controls.Add(Me.PropertyGridControl1)
        Me.SplitContainerControl1.Panel2.Padding = New System.Windows.Forms.Padding(4)
        Me.SplitContainerControl1.Panel2.Text = "Panel2"
        Me.SplitContainerControl1.Size = New System.Drawing.Size(700, 543)
        Me.SplitContainerControl1.SplitterPosition = 381
        Me.SplitContainerControl1.TabIndex = 0
        Me.SplitContainerControl1.Text = "SplitContainerControl1"
        '
        'SplitContainerControl2
        '
        Me.SplitContainerControl2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainerControl2.Horizontal = False
        Me.SplitContainerControl2.Location = New System.Drawing.Point(3, 3)
        Me.SplitContainerControl2.Name = "SplitContainerControl2"
        '
        'SplitContainerControl2.Panel1
        '
        Me.SplitContainerControl2.Panel1.Controls.Add(Me.TileControl1)
        Me.SplitContainerControl2.Panel1.Controls.Add(Me.PanelControl1)
        Me.SplitContainerControl2.Panel1.Text = "Panel1"
        '
        'SplitContainerControl2.Panel2
        '
        Me.SplitContainerControl2.Panel2.Controls.Add(Me.ListBox1)
        Me.SplitContainerControl2.Panel2.Controls.Add(Me.labElement)
        Me.SplitContainerControl2.Panel2.Controls.Add(Me.Panel1)
        Me.SplitContainerControl2.Panel2.Text = "Panel2"
        Me.SplitContainerControl2.Size = New System.Drawing.Size(375, 537)
        Me.SplitContainerControl2.SplitterPosition = 336
        Me.SplitContainerControl2.TabIndex = 4
        Me.SplitContainerControl2.Text = "SplitContainerControl2"
        '
        'TileControl1
        '
        Me.TileControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TileControl1.DragSize = New System.Drawing.Size(0, 0)
        Me.TileControl1.Groups.Add(Me.TileGroup1)
        Me.TileControl1.ItemSize = 128
        Me.TileControl1.Location = New System.Drawing.Point(0, 0)
        Me.TileControl1.MaxId = 1
        Me.TileControl1.Name = "TileControl1"
        Me.TileControl1.Orientation = System.Windows.Forms.Orientation.Vertical
        Me.TileControl1.Size = New System.Drawing.Size(375, 199)
        Me.TileControl1.TabIndex = 0
        Me.TileControl1.Text = "TileControl1"
        '
        'TileGroup1
        '
        Me.TileGroup1.Items.Add(Me.TileItem1)
        Me.TileGroup1.Name = "TileGroup1"
        Me.TileGroup1.Text = "TileGroup1"
        '
        'TileItem1
        '
        Me.TileItem1.BackgroundImageAlignment = DevExpress.XtraEditors.TileItemContentAlignment.BottomRight
        Me.TileItem1.BackgroundImageScaleMode = DevExpress.XtraEditors.TileItemImageScaleMode.ZoomInside
        TileItemElement1.Text = ""
        TileItemElement1.TextAlignment = DevExpress.XtraEditors.TileItemContentAlignment.TopCenter
        Me.TileItem1.Elements.Add(TileItemElement1)
        Me.TileItem1.Id = 0
        Me.TileItem1.ItemSize = DevExpress.XtraEditors.TileItemSize.Wide
        Me.TileItem1.Name = "TileItem1"
        '
        'PanelControl1
        '
        Me.PanelControl1.Controls.Add(Me.LabelControl1)
        Me.PanelControl1.Controls.Add(Me.DAGTextEdit)
        Me.PanelControl1.Controls.Add(Me.CommandTextEdit1)
        Me.PanelControl1.Controls.Add(Me.cbeTileSize)
        Me.PanelControl1.Controls.Add(Me.TileSizeLabel)
        Me.PanelControl1.Controls.Add(Me.DAGLabel)
        Me.PanelControl1.Controls.Add(Me.BackGroundLabel)
        Me.PanelControl1.Controls.Add(Me.BackGroundColorEdit1)
        Me.PanelControl1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PanelControl1.Location = New System.Drawing.Point(0, 199)
        Me.PanelControl1.Name = "PanelControl1"
        Me.PanelControl1.Size = New System.Drawing.Size(375, 137)
        Me.PanelControl1.TabIndex = 1
        '
        'LabelControl1
        '
        Me.LabelControl1.Location = New System.Drawing.Point(16, 9)
        Me.LabelControl1.Name = "LabelControl1"
        Me.LabelControl1.Size = New System.Drawing.Size(47, 13)
        Me.LabelControl1.TabIndex = 12
        Me.LabelControl1.Text = "Command"
        '
        'DAGTextEdit
        '
        Me.DAGTextEdit.Location = New System.Drawing.Point(165, 54)
        Me.DAGTextEdit.LookupCode = "DA"
        Me.DAGTextEdit.Name = "DAGTextEdit"
        Me.DAGTextEdit.Size = New System.Drawing.Size(162, 20)
        Me.DAGTextEdit.TabIndex = 11
        '
        'CommandTextEdit1
        '
        Me.CommandTextEdit1.Location = New System.Drawing.Point(16, 28)
        Me.CommandTextEdit1.Name = "CommandTextEdit1"
        Me.CommandTextEdit1.Size = New System.Drawing.Size(311, 20)
        Me.CommandTextEdit1.TabIndex = 11
        '
        'cbeTileSize
        '
        Me.cbeTileSize.Location = New System.Drawing.Point(165, 106)
        Me.cbeTileSize.Name = "cbeTileSize"
        Me.cbeTileSize.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cbeTileSize.Size = New System.Drawing.Size(162, 20)
        Me.cbeTileSize.TabIndex = 10
        '
        'TileSizeLabel
        '
        Me.TileSizeLabel.Location = New System.Drawing.Point(19, 111)
        Me.TileSizeLabel.Name = "TileSizeLabel"
        Me.TileSizeLabel.Size = New System.Drawing.Size(38, 13)
        Me.TileSizeLabel.TabIndex = 9
        Me.TileSizeLabel.Text = "Tile Size"
        '
        'DAGLabel
        '
        Me.DAGLabel.Location = New System.Drawing.Point(19, 57)
        Me.DAGLabel.Name = "DAGLabel"
        Me.DAGLabel.Size = New System.Drawing.Size(91, 13)
        Me.DAGLabel.TabIndex = 7
        Me.DAGLabel.Text = "Data Access Group"
        '
        'BackGroundLabel
        '
        Me.BackGroundLabel.Location = New System.Drawing.Point(18, 83)
        Me.BackGroundLabel.Name = "BackGroundLabel"
        Me.BackGroundLabel.Size = New System.Drawing.Size(60, 13)
        Me.BackGroundLabel.TabIndex = 7
        Me.BackGroundLabel.Text = "Back Ground"
        '
        'BackGroundColorEdit1
        '
        Me.BackGroundColorEdit1.EditValue = System.Drawing.Color.Empty
        Me.BackGroundColorEdit1.Location = New System.Drawing.Point(165, 80)
        Me.BackGroundColorEdit1.Name = "BackGroundColorEdit1"
        Me.BackGroundColorEdit1.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.BackGroundColorEdit1.Size = New System.Drawing.Size(162, 20)
        Me.BackGroundColorEdit1.TabIndex = 8
        '
        'ListBox1
        '
        Me.ListBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ListBox1.FormattingEnabled = True
        Me.ListBox1.Location = New System.Drawing.Point(0, 33)
        Me.ListBox1.Margin = New System.Windows.Forms.Padding(5)
        Me.ListBox1.Name = "ListBox1"
        Me.ListBox1.Size = New System.Drawing.Size(375, 114)
        Me.ListBox1.TabIndex = 1
        '
        'labElement
        '
        Me.labElement.Appearance.Font = New System.Drawing.Font("Tahoma", 14.0!)
        Me.labElement.Dock = System.Windows.Forms.DockStyle.Top
        Me.labElement.Location = New System.Drawing.Point(0, 0)
        Me.labElement.Name = "labElement"
        Me.labElement.Padding = New System.Windows.Forms.Padding(5)
        Me.labElement.Size = New System.Drawing.Size(121, 33)
        Me.labElement.TabIndex = 3
        Me.labElement.Text = "Tile Elements"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.btnOpen)
        Me.Panel1.Controls.Add(Me.btnSave)
        Me.Panel1.Controls.Add(Me.btnRemove)
        Me.Panel1.Controls.Add(Me.btnAdd)
        Me.Panel1.Controls.Add(Me.btnSaveAs)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 147)
        Me.Panel1.Margin = New System.Windows.Forms.Padding(5)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Padding = New System.Windows.Forms.Padding(5)
        Me.Panel1.Size = New System.Drawing.Size(375, 49)
        Me.Panel1.TabIndex = 2
        '
        'btnOpen
        '
        Me.btnOpen.Appearance.Options.UseTextOptions = True
        Me.btnOpen.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Near
        Me.btnOpen.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.UltraFlat
        Me.btnOpen.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnOpen.Image = CType(resources.GetObject("btnOpen.Image"), System.Drawing.Image)
        Me.btnOpen.Location = New System.Drawing.Point(242, 5)
        Me.btnOpen.Name = "btnOpen"
        Me.btnOpen.Size = New System.Drawing.Size(40, 39)
        Me.btnOpen.TabIndex = 3
        '
        'btnSave
        '
        Me.btnSave.Appearance.Options.UseTextOptions = True
        Me.btnSave.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Near
        Me.btnSave.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.UltraFlat
        Me.btnSave.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnSave.Image = CType(resources.GetObject("btnSave.Image"), System.Drawing.Image)
        Me.btnSave.Location = New System.Drawing.Point(282, 5)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(44, 39)
        Me.btnSave.TabIndex = 2
        '
        'btnRemove
        '
        Me.btnRemove.Appearance.Options.UseTextOptions = True
        Me.btnRemove.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Near
        Me.btnRemove.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.UltraFlat
        Me.btnRemove.Dock = System.Windows.Forms.DockStyle.Left
        Me.btnRemove.Image = CType(resources.GetObject("btnRemove.Image"), System.Drawing.Image)
        Me.btnRemove.Location = New System.Drawing.Point(47, 5)
        Me.btnRemove.Name = "btnRemove"
        Me.btnRemove.Size = New System.Drawing.Size(163, 39)
        Me.btnRemove.TabIndex = 1
        '
        'btnAdd
        '
        Me.btnAdd.Appearance.Options.UseTextOptions = True
        Me.btnAdd.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Near
        Me.btnAdd.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.UltraFlat
        Me.btnAdd.Dock = System.Windows.Forms.DockStyle.Left
        Me.btnAdd.Image = CType(resources.GetObject("btnAdd.Image"), System.Drawing.Image)
        Me.btnAdd.Location = New System.Drawing.Point(5, 5)
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.Size = New System.Drawing.Size(42, 39)
        Me.btnAdd.TabIndex = 0
        '
        'btnSaveAs
        '
        Me.btnSaveAs.Appearance.Options.UseTextOptions = True
        Me.btnSaveAs.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Near
        Me.btnSaveAs.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.UltraFlat
        Me.btnSaveAs.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnSaveAs.Image = CType(resources.GetObject("btnSaveAs.Image"), System.Drawing.Image)
        Me.btnSaveAs.Location = New System.Drawing.Point(326, 5)
        Me.btnSaveAs.Name = "btnSaveAs"
        Me.btnSaveAs.Size = New System.Drawing.Size(44, 39)
        Me.btnSaveAs.TabIndex = 4
        '
        'PropertyGridControl1
        '
        Me.PropertyGridControl1.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.PropertyGridControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PropertyGridControl1.Location = New System.Drawing.Point(4, 4)
        Me.PropertyGridControl1.Name = "PropertyGridControl1"
        Me.PropertyGridControl1.Size = New System.Drawing.Size(306, 535)
        Me.PropertyGridControl1.TabIndex = 1
        '
        'TileElementDialog
        '
        Me.ClientSize = New System.Drawing.Size(700, 543)
        Me.Controls.Add(Me.SplitContainerControl1)
        Me.Name = "TileElementDialog"
        Me.Text = "Form1"
        CType(Me.SplitContainerControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainerControl1.ResumeLayout(False)
        CType(Me.SplitContainerControl2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainerControl2.ResumeLayout(False)
        CType(Me.PanelControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelControl1.ResumeLayout(False)
        Me.PanelControl1.PerformLayout()
        CType(Me.DAGTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CommandTextEdit1.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cbeTileSize.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BackGroundColorEdit1.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        CType(Me.PropertyGridControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents SplitContainerControl1 As DevExpress.XtraEditors.SplitContainerControl
    Friend WithEvents TileControl1 As DevExpress.XtraEditors.TileControl
    Friend WithEvents PropertyGridControl1 As DevExpress.XtraVerticalGrid.PropertyGridControl
    Friend WithEvents TileGroup1 As DevExpress.XtraEditors.TileGroup
    Friend WithEvents TileItem1 As DevExpress.XtraEditors.TileItem
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents btnRemove As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnAdd As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents ListBox1 As System.Windows.Forms.ListBox
    Friend WithEvents labElement As DevExpress.XtraEditors.LabelControl
    Friend WithEvents btnOpen As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnSave As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents SplitContainerControl2 As DevExpress.XtraEditors.SplitContainerControl
    Friend WithEvents btnSaveAs As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents PanelControl1 As DevExpress.XtraEditors.PanelControl
    Friend WithEvents BackGroundLabel As DevExpress.XtraEditors.LabelControl
    Friend WithEvents BackGroundColorEdit1 As DevExpress.XtraEditors.ColorEdit
    Friend WithEvents cbeTileSize As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents TileSizeLabel As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl1 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents CommandTextEdit1 As DevExpress.XtraEditors.TextEdit
    Friend WithEvents DAGTextEdit As velvatix.UI.Controls.velvatixLookupEdit
    Friend WithEvents DAGLabel As DevExpress.XtraEditors.LabelControl
End Class
