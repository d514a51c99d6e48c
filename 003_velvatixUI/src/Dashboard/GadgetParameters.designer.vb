Namespace Dashboard
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class GadgetParameters
    Inherits DevExpress.XtraEditors.XtraUserControl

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
        Me.components = New System.ComponentModel.Container()
        Me.VGridControl1 = New DevExpress.XtraVerticalGrid.VGridControl()
        Me.UCGadgetBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.RepositoryItemToggleSwitch1 = New DevExpress.XtraEditors.Repository.RepositoryItemToggleSwitch()
        Me.RepositoryItemToggleSwitch2 = New DevExpress.XtraEditors.Repository.RepositoryItemToggleSwitch()
        Me.RepositoryItemToggleSwitch3 = New DevExpress.XtraEditors.Repository.RepositoryItemToggleSwitch()
        Me.RepositoryItemToggleSwitch4 = New DevExpress.XtraEditors.Repository.RepositoryItemToggleSwitch()
        Me.RepositoryItemToggleSwitch5 = New DevExpress.XtraEditors.Repository.RepositoryItemToggleSwitch()
        Me.RepositoryItemToggleSwitch6 = New DevExpress.XtraEditors.Repository.RepositoryItemToggleSwitch()
        Me.RepositoryItemToggleSwitch7 = New DevExpress.XtraEditors.Repository.RepositoryItemToggleSwitch()
        Me.RepositoryItemToggleSwitch8 = New DevExpress.XtraEditors.Repository.RepositoryItemToggleSwitch()
        Me.RepositoryItemToggleSwitch9 = New DevExpress.XtraEditors.Repository.RepositoryItemToggleSwitch()
        Me.RepositoryItemToggleSwitch10 = New DevExpress.XtraEditors.Repository.RepositoryItemToggleSwitch()
        Me.RepositoryItemToggleSwitch11 = New DevExpress.XtraEditors.Repository.RepositoryItemToggleSwitch()
        Me.RepositoryItemTextEdit1 = New DevExpress.XtraEditors.Repository.RepositoryItemTextEdit()
        Me.rowGadgetID = New DevExpress.XtraVerticalGrid.Rows.EditorRow()
        Me.rowDescription = New DevExpress.XtraVerticalGrid.Rows.EditorRow()
        Me.rowTitle = New DevExpress.XtraVerticalGrid.Rows.EditorRow()
        Me.rowUseP1 = New DevExpress.XtraVerticalGrid.Rows.EditorRow()
        Me.rowUseP2 = New DevExpress.XtraVerticalGrid.Rows.EditorRow()
        Me.rowUseP3 = New DevExpress.XtraVerticalGrid.Rows.EditorRow()
        Me.rowUseP4 = New DevExpress.XtraVerticalGrid.Rows.EditorRow()
        Me.rowUseP5 = New DevExpress.XtraVerticalGrid.Rows.EditorRow()
        Me.rowUseP6 = New DevExpress.XtraVerticalGrid.Rows.EditorRow()
        Me.rowUseP7 = New DevExpress.XtraVerticalGrid.Rows.EditorRow()
        Me.rowUseP8 = New DevExpress.XtraVerticalGrid.Rows.EditorRow()
        Me.rowUseP9 = New DevExpress.XtraVerticalGrid.Rows.EditorRow()
        Me.rowUseP10 = New DevExpress.XtraVerticalGrid.Rows.EditorRow()
        Me.rowUseL1 = New DevExpress.XtraVerticalGrid.Rows.EditorRow()
        Me.WindowsUIButtonPanel1 = New DevExpress.XtraBars.Docking2010.WindowsUIButtonPanel()
        Me.CaptionLabel = New DevExpress.XtraEditors.LabelControl()
        CType(Me.VGridControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.UCGadgetBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemToggleSwitch1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemToggleSwitch2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemToggleSwitch3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemToggleSwitch4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemToggleSwitch5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemToggleSwitch6, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemToggleSwitch7, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemToggleSwitch8, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemToggleSwitch9, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemToggleSwitch10, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemToggleSwitch11, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemTextEdit1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'VGridControl1
        '
        Me.VGridControl1.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.VGridControl1.Cursor = System.Windows.Forms.Cursors.SizeWE
        Me.VGridControl1.DataSource = Me.UCGadgetBindingSource
        Me.VGridControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.VGridControl1.Location = New System.Drawing.Point(0, 52)
        Me.VGridControl1.Name = "VGridControl1"
        Me.VGridControl1.OptionsBehavior.DragRowHeaders = True
        Me.VGridControl1.OptionsLayout.StoreAppearance = True
        Me.VGridControl1.OptionsMenu.EnableContextMenu = True
        Me.VGridControl1.OptionsView.AllowGlyphSkinning = True
        Me.VGridControl1.RecordWidth = 200
        Me.VGridControl1.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.RepositoryItemToggleSwitch1, Me.RepositoryItemToggleSwitch2, Me.RepositoryItemToggleSwitch3, Me.RepositoryItemToggleSwitch4, Me.RepositoryItemToggleSwitch5, Me.RepositoryItemToggleSwitch6, Me.RepositoryItemToggleSwitch7, Me.RepositoryItemToggleSwitch8, Me.RepositoryItemToggleSwitch9, Me.RepositoryItemToggleSwitch10, Me.RepositoryItemToggleSwitch11, Me.RepositoryItemTextEdit1})
        Me.VGridControl1.RowHeaderWidth = 171
        Me.VGridControl1.Rows.AddRange(New DevExpress.XtraVerticalGrid.Rows.BaseRow() {Me.rowGadgetID, Me.rowDescription, Me.rowTitle, Me.rowUseP1, Me.rowUseP2, Me.rowUseP3, Me.rowUseP4, Me.rowUseP5, Me.rowUseP6, Me.rowUseP7, Me.rowUseP8, Me.rowUseP9, Me.rowUseP10, Me.rowUseL1})
        Me.VGridControl1.Size = New System.Drawing.Size(739, 360)
        Me.VGridControl1.TabIndex = 0
        '
        'UCGadgetBindingSource
        '
        Me.UCGadgetBindingSource.DataSource = GetType(velvatix.UI.Dashboard.UCGadget)
        '
        'RepositoryItemToggleSwitch1
        '
        Me.RepositoryItemToggleSwitch1.AutoHeight = False
        Me.RepositoryItemToggleSwitch1.GlyphAlignment = DevExpress.Utils.HorzAlignment.Near
        Me.RepositoryItemToggleSwitch1.Name = "RepositoryItemToggleSwitch1"
        Me.RepositoryItemToggleSwitch1.OffText = "Off"
        Me.RepositoryItemToggleSwitch1.OnText = "On"
        '
        'RepositoryItemToggleSwitch2
        '
        Me.RepositoryItemToggleSwitch2.AutoHeight = False
        Me.RepositoryItemToggleSwitch2.GlyphAlignment = DevExpress.Utils.HorzAlignment.Near
        Me.RepositoryItemToggleSwitch2.Name = "RepositoryItemToggleSwitch2"
        Me.RepositoryItemToggleSwitch2.OffText = "Off"
        Me.RepositoryItemToggleSwitch2.OnText = "On"
        '
        'RepositoryItemToggleSwitch3
        '
        Me.RepositoryItemToggleSwitch3.AutoHeight = False
        Me.RepositoryItemToggleSwitch3.GlyphAlignment = DevExpress.Utils.HorzAlignment.Near
        Me.RepositoryItemToggleSwitch3.Name = "RepositoryItemToggleSwitch3"
        Me.RepositoryItemToggleSwitch3.OffText = "Off"
        Me.RepositoryItemToggleSwitch3.OnText = "On"
        '
        'RepositoryItemToggleSwitch4
        '
        Me.RepositoryItemToggleSwitch4.AutoHeight = False
        Me.RepositoryItemToggleSwitch4.GlyphAlignment = DevExpress.Utils.HorzAlignment.Near
        Me.RepositoryItemToggleSwitch4.Name = "RepositoryItemToggleSwitch4"
        Me.RepositoryItemToggleSwitch4.OffText = "Off"
        Me.RepositoryItemToggleSwitch4.OnText = "On"
        '
        'RepositoryItemToggleSwitch5
        '
        Me.RepositoryItemToggleSwitch5.AutoHeight = False
        Me.RepositoryItemToggleSwitch5.GlyphAlignment = DevExpress.Utils.HorzAlignment.Near
        Me.RepositoryItemToggleSwitch5.Name = "RepositoryItemToggleSwitch5"
        Me.RepositoryItemToggleSwitch5.OffText = "Off"
        Me.RepositoryItemToggleSwitch5.OnText = "On"
        '
        'RepositoryItemToggleSwitch6
        '
        Me.RepositoryItemToggleSwitch6.AutoHeight = False
        Me.RepositoryItemToggleSwitch6.GlyphAlignment = DevExpress.Utils.HorzAlignment.Near
        Me.RepositoryItemToggleSwitch6.Name = "RepositoryItemToggleSwitch6"
        Me.RepositoryItemToggleSwitch6.OffText = "Off"
        Me.RepositoryItemToggleSwitch6.OnText = "On"
        '
        'RepositoryItemToggleSwitch7
        '
        Me.RepositoryItemToggleSwitch7.AutoHeight = False
        Me.RepositoryItemToggleSwitch7.GlyphAlignment = DevExpress.Utils.HorzAlignment.Near
        Me.RepositoryItemToggleSwitch7.Name = "RepositoryItemToggleSwitch7"
        Me.RepositoryItemToggleSwitch7.OffText = "Off"
        Me.RepositoryItemToggleSwitch7.OnText = "On"
        '
        'RepositoryItemToggleSwitch8
        '
        Me.RepositoryItemToggleSwitch8.AutoHeight = False
        Me.RepositoryItemToggleSwitch8.GlyphAlignment = DevExpress.Utils.HorzAlignment.Near
        Me.RepositoryItemToggleSwitch8.Name = "RepositoryItemToggleSwitch8"
        Me.RepositoryItemToggleSwitch8.OffText = "Off"
        Me.RepositoryItemToggleSwitch8.OnText = "On"
        '
        'RepositoryItemToggleSwitch9
        '
        Me.RepositoryItemToggleSwitch9.AutoHeight = False
        Me.RepositoryItemToggleSwitch9.GlyphAlignment = DevExpress.Utils.HorzAlignment.Near
        Me.RepositoryItemToggleSwitch9.Name = "RepositoryItemToggleSwitch9"
        Me.RepositoryItemToggleSwitch9.OffText = "Off"
        Me.RepositoryItemToggleSwitch9.OnText = "On"
        '
        'RepositoryItemToggleSwitch10
        '
        Me.RepositoryItemToggleSwitch10.AutoHeight = False
        Me.RepositoryItemToggleSwitch10.GlyphAlignment = DevExpress.Utils.HorzAlignment.Near
        Me.RepositoryItemToggleSwitch10.Name = "RepositoryItemToggleSwitch10"
        Me.RepositoryItemToggleSwitch10.OffText = "Off"
        Me.RepositoryItemToggleSwitch10.OnText = "On"
        '
        'RepositoryItemToggleSwitch11
        '
        Me.RepositoryItemToggleSwitch11.AutoHeight = False
        Me.RepositoryItemToggleSwitch11.GlyphAlignment = DevExpress.Utils.HorzAlignment.Near
        Me.RepositoryItemToggleSwitch11.Name = "RepositoryItemToggleSwitch11"
        Me.RepositoryItemToggleSwitch11.OffText = "Off"
        Me.RepositoryItemToggleSwitch11.OnText = "On"
        '
        'RepositoryItemTextEdit1
        '
        Me.RepositoryItemTextEdit1.AutoHeight = False
        Me.RepositoryItemTextEdit1.Name = "RepositoryItemTextEdit1"
        '
        'rowGadgetID
        '
        Me.rowGadgetID.Name = "rowGadgetID"
        Me.rowGadgetID.Properties.Caption = "Gadget ID"
        Me.rowGadgetID.Properties.FieldName = "GadgetID"
        Me.rowGadgetID.Properties.ReadOnly = True
        '
        'rowDescription
        '
        Me.rowDescription.Name = "rowDescription"
        Me.rowDescription.Properties.Caption = "Description"
        Me.rowDescription.Properties.FieldName = "Description"
        Me.rowDescription.Properties.ReadOnly = True
        '
        'rowTitle
        '
        Me.rowTitle.Height = 32
        Me.rowTitle.Name = "rowTitle"
        Me.rowTitle.Properties.Caption = "Title"
        Me.rowTitle.Properties.FieldName = "Title"
        Me.rowTitle.Properties.RowEdit = Me.RepositoryItemTextEdit1
        '
        'rowUseP1
        '
        Me.rowUseP1.Name = "rowUseP1"
        Me.rowUseP1.Properties.Caption = "Use P1"
        Me.rowUseP1.Properties.FieldName = "UseP1"
        Me.rowUseP1.Properties.RowEdit = Me.RepositoryItemToggleSwitch1
        '
        'rowUseP2
        '
        Me.rowUseP2.Name = "rowUseP2"
        Me.rowUseP2.Properties.Caption = "Use P2"
        Me.rowUseP2.Properties.FieldName = "UseP2"
        Me.rowUseP2.Properties.RowEdit = Me.RepositoryItemToggleSwitch2
        '
        'rowUseP3
        '
        Me.rowUseP3.Name = "rowUseP3"
        Me.rowUseP3.Properties.Caption = "Use P3"
        Me.rowUseP3.Properties.FieldName = "UseP3"
        Me.rowUseP3.Properties.RowEdit = Me.RepositoryItemToggleSwitch3
        '
        'rowUseP4
        '
        Me.rowUseP4.Name = "rowUseP4"
        Me.rowUseP4.Properties.Caption = "Use P4"
        Me.rowUseP4.Properties.FieldName = "UseP4"
        Me.rowUseP4.Properties.RowEdit = Me.RepositoryItemToggleSwitch4
        '
        'rowUseP5
        '
        Me.rowUseP5.Name = "rowUseP5"
        Me.rowUseP5.Properties.Caption = "Use P5"
        Me.rowUseP5.Properties.FieldName = "UseP5"
        Me.rowUseP5.Properties.RowEdit = Me.RepositoryItemToggleSwitch5
        '
        'rowUseP6
        '
        Me.rowUseP6.Name = "rowUseP6"
        Me.rowUseP6.Properties.Caption = "Use P6"
        Me.rowUseP6.Properties.FieldName = "UseP6"
        Me.rowUseP6.Properties.RowEdit = Me.RepositoryItemToggleSwitch6
        '
        'rowUseP7
        '
        Me.rowUseP7.Name = "rowUseP7"
        Me.rowUseP7.Properties.Caption = "Use P7"
        Me.rowUseP7.Properties.FieldName = "UseP7"
        Me.rowUseP7.Properties.RowEdit = Me.RepositoryItemToggleSwitch7
        '
        'rowUseP8
        '
        Me.rowUseP8.Name = "rowUseP8"
        Me.rowUseP8.Properties.Caption = "Use P8"
        Me.rowUseP8.Properties.FieldName = "UseP8"
        Me.rowUseP8.Properties.RowEdit = Me.RepositoryItemToggleSwitch8
        '
        'rowUseP9
        '
        Me.rowUseP9.Name = "rowUseP9"
        Me.rowUseP9.Properties.Caption = "Use P9"
        Me.rowUseP9.Properties.FieldName = "UseP9"
        Me.rowUseP9.Properties.RowEdit = Me.RepositoryItemToggleSwitch9
        '
        'rowUseP10
        '
        Me.rowUseP10.Name = "rowUseP10"
        Me.rowUseP10.Properties.Caption = "Use P10"
        Me.rowUseP10.Properties.FieldName = "UseP10"
        Me.rowUseP10.Properties.RowEdit = Me.RepositoryItemToggleSwitch10
        '
        'rowUseL1
        '
        Me.rowUseL1.Name = "rowUseL1"
        Me.rowUseL1.Properties.Caption = "Use L1"
        Me.rowUseL1.Properties.FieldName = "UseL1"
        Me.rowUseL1.Properties.RowEdit = Me.RepositoryItemToggleSwitch11
        '
        'WindowsUIButtonPanel1
        '
        Me.WindowsUIButtonPanel1.BackColor = System.Drawing.Color.Transparent
        Me.WindowsUIButtonPanel1.Buttons.AddRange(New DevExpress.XtraEditors.ButtonPanel.IBaseButton() {New DevExpress.XtraBars.Docking2010.WindowsUIButton("Button", Nothing, -1, DevExpress.XtraBars.Docking2010.ImageLocation.[Default], DevExpress.XtraBars.Docking2010.ButtonStyle.PushButton, "", False, -1, True, Nothing, True, False, True, Nothing, Nothing, -1, False, False)})
        Me.WindowsUIButtonPanel1.ContentAlignment = System.Drawing.ContentAlignment.MiddleRight
        Me.WindowsUIButtonPanel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.WindowsUIButtonPanel1.Location = New System.Drawing.Point(0, 412)
        Me.WindowsUIButtonPanel1.Name = "WindowsUIButtonPanel1"
        Me.WindowsUIButtonPanel1.Padding = New System.Windows.Forms.Padding(0, 0, 10, 0)
        Me.WindowsUIButtonPanel1.Size = New System.Drawing.Size(739, 52)
        Me.WindowsUIButtonPanel1.TabIndex = 1
        Me.WindowsUIButtonPanel1.Text = "WindowsUIButtonPanel1"
        '
        'CaptionLabel
        '
        Me.CaptionLabel.Appearance.Font = New System.Drawing.Font("Segoe UI", 20.0!)
        Me.CaptionLabel.Dock = System.Windows.Forms.DockStyle.Top
        Me.CaptionLabel.Location = New System.Drawing.Point(0, 5)
        Me.CaptionLabel.Name = "CaptionLabel"
        Me.CaptionLabel.Padding = New System.Windows.Forms.Padding(20, 0, 0, 10)
        Me.CaptionLabel.Size = New System.Drawing.Size(114, 47)
        Me.CaptionLabel.TabIndex = 2
        Me.CaptionLabel.Text = "Caption"
        '
        'GadgetParameters
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.VGridControl1)
        Me.Controls.Add(Me.CaptionLabel)
        Me.Controls.Add(Me.WindowsUIButtonPanel1)
        Me.Name = "GadgetParameters"
        Me.Padding = New System.Windows.Forms.Padding(0, 5, 0, 0)
        Me.Size = New System.Drawing.Size(739, 464)
        CType(Me.VGridControl1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.UCGadgetBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemToggleSwitch1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemToggleSwitch2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemToggleSwitch3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemToggleSwitch4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemToggleSwitch5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemToggleSwitch6, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemToggleSwitch7, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemToggleSwitch8, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemToggleSwitch9, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemToggleSwitch10, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemToggleSwitch11, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemTextEdit1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents UCGadgetBindingSource As System.Windows.Forms.BindingSource
    Friend WithEvents VGridControl1 As DevExpress.XtraVerticalGrid.VGridControl
    Friend WithEvents RepositoryItemToggleSwitch1 As DevExpress.XtraEditors.Repository.RepositoryItemToggleSwitch
    Friend WithEvents RepositoryItemToggleSwitch2 As DevExpress.XtraEditors.Repository.RepositoryItemToggleSwitch
    Friend WithEvents RepositoryItemToggleSwitch3 As DevExpress.XtraEditors.Repository.RepositoryItemToggleSwitch
    Friend WithEvents RepositoryItemToggleSwitch4 As DevExpress.XtraEditors.Repository.RepositoryItemToggleSwitch
    Friend WithEvents RepositoryItemToggleSwitch5 As DevExpress.XtraEditors.Repository.RepositoryItemToggleSwitch
    Friend WithEvents RepositoryItemToggleSwitch6 As DevExpress.XtraEditors.Repository.RepositoryItemToggleSwitch
    Friend WithEvents RepositoryItemToggleSwitch7 As DevExpress.XtraEditors.Repository.RepositoryItemToggleSwitch
    Friend WithEvents RepositoryItemToggleSwitch8 As DevExpress.XtraEditors.Repository.RepositoryItemToggleSwitch
    Friend WithEvents RepositoryItemToggleSwitch9 As DevExpress.XtraEditors.Repository.RepositoryItemToggleSwitch
    Friend WithEvents RepositoryItemToggleSwitch10 As DevExpress.XtraEditors.Repository.RepositoryItemToggleSwitch
    Friend WithEvents RepositoryItemToggleSwitch11 As DevExpress.XtraEditors.Repository.RepositoryItemToggleSwitch
    Friend WithEvents RepositoryItemTextEdit1 As DevExpress.XtraEditors.Repository.RepositoryItemTextEdit
    Friend WithEvents WindowsUIButtonPanel1 As DevExpress.XtraBars.Docking2010.WindowsUIButtonPanel
    Friend WithEvents CaptionLabel As DevExpress.XtraEditors.LabelControl
    Friend WithEvents rowGadgetID As DevExpress.XtraVerticalGrid.Rows.EditorRow
    Friend WithEvents rowDescription As DevExpress.XtraVerticalGrid.Rows.EditorRow
    Friend WithEvents rowTitle As DevExpress.XtraVerticalGrid.Rows.EditorRow
    Friend WithEvents rowUseP1 As DevExpress.XtraVerticalGrid.Rows.EditorRow
    Friend WithEvents rowUseP2 As DevExpress.XtraVerticalGrid.Rows.EditorRow
    Friend WithEvents rowUseP3 As DevExpress.XtraVerticalGrid.Rows.EditorRow
    Friend WithEvents rowUseP4 As DevExpress.XtraVerticalGrid.Rows.EditorRow
    Friend WithEvents rowUseP5 As DevExpress.XtraVerticalGrid.Rows.EditorRow
    Friend WithEvents rowUseP6 As DevExpress.XtraVerticalGrid.Rows.EditorRow
    Friend WithEvents rowUseP7 As DevExpress.XtraVerticalGrid.Rows.EditorRow
    Friend WithEvents rowUseP8 As DevExpress.XtraVerticalGrid.Rows.EditorRow
    Friend WithEvents rowUseP9 As DevExpress.XtraVerticalGrid.Rows.EditorRow
    Friend WithEvents rowUseP10 As DevExpress.XtraVerticalGrid.Rows.EditorRow
    Friend WithEvents rowUseL1 As DevExpress.XtraVerticalGrid.Rows.EditorRow

End Class
End Namespace
