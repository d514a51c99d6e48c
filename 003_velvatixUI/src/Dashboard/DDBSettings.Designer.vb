Namespace Dashboard
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DDBSettings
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
        Dim DescriptionLabel As System.Windows.Forms.Label
        Dim OwnerLabel As System.Windows.Forms.Label
        Dim EntitiesLabel As System.Windows.Forms.Label
        Dim P1Label As System.Windows.Forms.Label
        Dim P2Label As System.Windows.Forms.Label
        Dim P3Label As System.Windows.Forms.Label
        Dim P4Label As System.Windows.Forms.Label
        Dim P5Label As System.Windows.Forms.Label
        Dim P6Label As System.Windows.Forms.Label
        Dim P7Label As System.Windows.Forms.Label
        Dim P8Label As System.Windows.Forms.Label
        Dim P9Label As System.Windows.Forms.Label
        Dim L1Label As System.Windows.Forms.Label
        Dim P10Label As System.Windows.Forms.Label
        Dim Label1 As System.Windows.Forms.Label
        Dim GroupLabel2 As System.Windows.Forms.Label
        Dim SuspendLabel As System.Windows.Forms.Label
        Me.DDBBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.TitleGroup = New DevExpress.XtraEditors.GroupControl()
        Me.EntitiesTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.OwnerTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.GroupTextBox = New DevExpress.XtraEditors.TextEdit()
        Me.DescriptionTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.DdbPageTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.ParameterGroup = New DevExpress.XtraEditors.GroupControl()
        Me.L1IsLazyCheckEdit = New DevExpress.XtraEditors.CheckEdit()
        Me.P10IsLazyCheckEdit = New DevExpress.XtraEditors.CheckEdit()
        Me.P9IsLazyCheckEdit = New DevExpress.XtraEditors.CheckEdit()
        Me.P8IsLazyCheckEdit = New DevExpress.XtraEditors.CheckEdit()
        Me.P7IsLazyCheckEdit = New DevExpress.XtraEditors.CheckEdit()
        Me.P6IsLazyCheckEdit = New DevExpress.XtraEditors.CheckEdit()
        Me.P5IsLazyCheckEdit = New DevExpress.XtraEditors.CheckEdit()
        Me.P4IsLazyCheckEdit = New DevExpress.XtraEditors.CheckEdit()
        Me.P3IsLazyCheckEdit = New DevExpress.XtraEditors.CheckEdit()
        Me.P2IsLazyCheckEdit = New DevExpress.XtraEditors.CheckEdit()
        Me.P10TextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.P9TextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.P8TextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.P7TextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.P6TextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.P5TextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.P4TextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.P3TextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.P2TextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.P1IsLazyCheckEdit = New DevExpress.XtraEditors.CheckEdit()
        Me.P1TextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.L1TextEdit = New DevExpress.XtraEditors.MemoEdit()
        Me.btnClose = New DevExpress.XtraEditors.SimpleButton()
        Me.btnGadgets = New DevExpress.XtraEditors.SimpleButton()
        Me.DashboardSettingsLabel = New DevExpress.XtraEditors.LabelControl()
        Me.SuspendTextEdit = New DevExpress.XtraEditors.TextEdit()
        DescriptionLabel = New System.Windows.Forms.Label()
        OwnerLabel = New System.Windows.Forms.Label()
        EntitiesLabel = New System.Windows.Forms.Label()
        P1Label = New System.Windows.Forms.Label()
        P2Label = New System.Windows.Forms.Label()
        P3Label = New System.Windows.Forms.Label()
        P4Label = New System.Windows.Forms.Label()
        P5Label = New System.Windows.Forms.Label()
        P6Label = New System.Windows.Forms.Label()
        P7Label = New System.Windows.Forms.Label()
        P8Label = New System.Windows.Forms.Label()
        P9Label = New System.Windows.Forms.Label()
        L1Label = New System.Windows.Forms.Label()
        P10Label = New System.Windows.Forms.Label()
        Label1 = New System.Windows.Forms.Label()
        GroupLabel2 = New System.Windows.Forms.Label()
        SuspendLabel = New System.Windows.Forms.Label()
        CType(Me.DDBBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TitleGroup, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TitleGroup.SuspendLayout()
        CType(Me.EntitiesTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.OwnerTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GroupTextBox.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DescriptionTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DdbPageTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ParameterGroup, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ParameterGroup.SuspendLayout()
        CType(Me.L1IsLazyCheckEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.P10IsLazyCheckEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.P9IsLazyCheckEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.P8IsLazyCheckEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.P7IsLazyCheckEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.P6IsLazyCheckEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.P5IsLazyCheckEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.P4IsLazyCheckEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.P3IsLazyCheckEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.P2IsLazyCheckEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.P10TextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.P9TextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.P8TextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.P7TextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.P6TextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.P5TextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.P4TextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.P3TextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.P2TextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.P1IsLazyCheckEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.P1TextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.L1TextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SuspendTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'DescriptionLabel
        '
        DescriptionLabel.AutoSize = True
        DescriptionLabel.Location = New System.Drawing.Point(5, 27)
        DescriptionLabel.Name = "DescriptionLabel"
        DescriptionLabel.Size = New System.Drawing.Size(64, 13)
        DescriptionLabel.TabIndex = 2
        DescriptionLabel.Text = "Description:"
        '
        'OwnerLabel
        '
        OwnerLabel.AutoSize = True
        OwnerLabel.Location = New System.Drawing.Point(5, 79)
        OwnerLabel.Name = "OwnerLabel"
        OwnerLabel.Size = New System.Drawing.Size(43, 13)
        OwnerLabel.TabIndex = 4
        OwnerLabel.Text = "Owner:"
        '
        'EntitiesLabel
        '
        EntitiesLabel.AutoSize = True
        EntitiesLabel.Location = New System.Drawing.Point(5, 105)
        EntitiesLabel.Name = "EntitiesLabel"
        EntitiesLabel.Size = New System.Drawing.Size(46, 13)
        EntitiesLabel.TabIndex = 6
        EntitiesLabel.Text = "Entities:"
        '
        'P1Label
        '
        P1Label.AutoSize = True
        P1Label.Location = New System.Drawing.Point(17, 54)
        P1Label.Name = "P1Label"
        P1Label.Size = New System.Drawing.Size(23, 13)
        P1Label.TabIndex = 0
        P1Label.Text = "P1:"
        '
        'P2Label
        '
        P2Label.AutoSize = True
        P2Label.Location = New System.Drawing.Point(17, 80)
        P2Label.Name = "P2Label"
        P2Label.Size = New System.Drawing.Size(23, 13)
        P2Label.TabIndex = 3
        P2Label.Text = "P2:"
        '
        'P3Label
        '
        P3Label.AutoSize = True
        P3Label.Location = New System.Drawing.Point(17, 106)
        P3Label.Name = "P3Label"
        P3Label.Size = New System.Drawing.Size(23, 13)
        P3Label.TabIndex = 5
        P3Label.Text = "P3:"
        '
        'P4Label
        '
        P4Label.AutoSize = True
        P4Label.Location = New System.Drawing.Point(17, 132)
        P4Label.Name = "P4Label"
        P4Label.Size = New System.Drawing.Size(23, 13)
        P4Label.TabIndex = 7
        P4Label.Text = "P4:"
        '
        'P5Label
        '
        P5Label.AutoSize = True
        P5Label.Location = New System.Drawing.Point(17, 158)
        P5Label.Name = "P5Label"
        P5Label.Size = New System.Drawing.Size(23, 13)
        P5Label.TabIndex = 9
        P5Label.Text = "P5:"
        '
        'P6Label
        '
        P6Label.AutoSize = True
        P6Label.Location = New System.Drawing.Point(17, 184)
        P6Label.Name = "P6Label"
        P6Label.Size = New System.Drawing.Size(23, 13)
        P6Label.TabIndex = 11
        P6Label.Text = "P6:"
        '
        'P7Label
        '
        P7Label.AutoSize = True
        P7Label.Location = New System.Drawing.Point(17, 210)
        P7Label.Name = "P7Label"
        P7Label.Size = New System.Drawing.Size(23, 13)
        P7Label.TabIndex = 13
        P7Label.Text = "P7:"
        '
        'P8Label
        '
        P8Label.AutoSize = True
        P8Label.Location = New System.Drawing.Point(17, 236)
        P8Label.Name = "P8Label"
        P8Label.Size = New System.Drawing.Size(23, 13)
        P8Label.TabIndex = 15
        P8Label.Text = "P8:"
        '
        'P9Label
        '
        P9Label.AutoSize = True
        P9Label.Location = New System.Drawing.Point(17, 262)
        P9Label.Name = "P9Label"
        P9Label.Size = New System.Drawing.Size(23, 13)
        P9Label.TabIndex = 17
        P9Label.Text = "P9:"
        '
        'L1Label
        '
        L1Label.AutoSize = True
        L1Label.Location = New System.Drawing.Point(18, 310)
        L1Label.Name = "L1Label"
        L1Label.Size = New System.Drawing.Size(22, 13)
        L1Label.TabIndex = 19
        L1Label.Text = "L1:"
        '
        'P10Label
        '
        P10Label.AutoSize = True
        P10Label.Location = New System.Drawing.Point(17, 288)
        P10Label.Name = "P10Label"
        P10Label.Size = New System.Drawing.Size(29, 13)
        P10Label.TabIndex = 21
        P10Label.Text = "P10:"
        '
        'Label1
        '
        Label1.AutoSize = True
        Label1.Font = New System.Drawing.Font("Segoe UI", 12.0!)
        Label1.Location = New System.Drawing.Point(274, 24)
        Label1.Name = "Label1"
        Label1.Size = New System.Drawing.Size(101, 21)
        Label1.TabIndex = 0
        Label1.Text = "Delay update"
        '
        'GroupLabel2
        '
        GroupLabel2.AutoSize = True
        GroupLabel2.Location = New System.Drawing.Point(5, 53)
        GroupLabel2.Name = "GroupLabel2"
        GroupLabel2.Size = New System.Drawing.Size(40, 13)
        GroupLabel2.TabIndex = 2
        GroupLabel2.Text = "Group:"
        '
        'DDBBindingSource
        '
        Me.DDBBindingSource.DataSource = GetType(velvatix.BO.Gadget.DDB)
        '
        'TitleGroup
        '
        Me.TitleGroup.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.TitleGroup.Appearance.Options.UseBackColor = True
        Me.TitleGroup.Controls.Add(SuspendLabel)
        Me.TitleGroup.Controls.Add(Me.SuspendTextEdit)
        Me.TitleGroup.Controls.Add(EntitiesLabel)
        Me.TitleGroup.Controls.Add(Me.EntitiesTextEdit)
        Me.TitleGroup.Controls.Add(OwnerLabel)
        Me.TitleGroup.Controls.Add(Me.OwnerTextEdit)
        Me.TitleGroup.Controls.Add(GroupLabel2)
        Me.TitleGroup.Controls.Add(DescriptionLabel)
        Me.TitleGroup.Controls.Add(Me.GroupTextBox)
        Me.TitleGroup.Controls.Add(Me.DescriptionTextEdit)
        Me.TitleGroup.Location = New System.Drawing.Point(11, 45)
        Me.TitleGroup.Name = "TitleGroup"
        Me.TitleGroup.Size = New System.Drawing.Size(397, 142)
        Me.TitleGroup.TabIndex = 0
        Me.TitleGroup.Text = "Title"
        '
        'EntitiesTextEdit
        '
        Me.EntitiesTextEdit.DataBindings.Add(New System.Windows.Forms.Binding("EditValue", Me.DDBBindingSource, "Entities", True))
        Me.EntitiesTextEdit.Location = New System.Drawing.Point(114, 102)
        Me.EntitiesTextEdit.Name = "EntitiesTextEdit"
        Me.EntitiesTextEdit.Size = New System.Drawing.Size(273, 20)
        Me.EntitiesTextEdit.TabIndex = 4
        '
        'OwnerTextEdit
        '
        Me.OwnerTextEdit.DataBindings.Add(New System.Windows.Forms.Binding("EditValue", Me.DDBBindingSource, "Owner", True))
        Me.OwnerTextEdit.Location = New System.Drawing.Point(114, 76)
        Me.OwnerTextEdit.Name = "OwnerTextEdit"
        Me.OwnerTextEdit.Size = New System.Drawing.Size(100, 20)
        Me.OwnerTextEdit.TabIndex = 2
        '
        'GroupTextBox
        '
        Me.GroupTextBox.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.DDBBindingSource, "Group", True))
        Me.GroupTextBox.Location = New System.Drawing.Point(114, 50)
        Me.GroupTextBox.Name = "GroupTextBox"
        Me.GroupTextBox.Size = New System.Drawing.Size(273, 20)
        Me.GroupTextBox.TabIndex = 1
        '
        'DescriptionTextEdit
        '
        Me.DescriptionTextEdit.DataBindings.Add(New System.Windows.Forms.Binding("EditValue", Me.DDBBindingSource, "Description", True))
        Me.DescriptionTextEdit.Location = New System.Drawing.Point(114, 24)
        Me.DescriptionTextEdit.Name = "DescriptionTextEdit"
        Me.DescriptionTextEdit.Size = New System.Drawing.Size(273, 20)
        Me.DescriptionTextEdit.TabIndex = 0
        '
        'DdbPageTextEdit
        '
        Me.DdbPageTextEdit.DataBindings.Add(New System.Windows.Forms.Binding("EditValue", Me.DDBBindingSource, "DdbPage", True))
        Me.DdbPageTextEdit.Enabled = False
        Me.DdbPageTextEdit.Location = New System.Drawing.Point(229, 12)
        Me.DdbPageTextEdit.Name = "DdbPageTextEdit"
        Me.DdbPageTextEdit.Size = New System.Drawing.Size(75, 20)
        Me.DdbPageTextEdit.TabIndex = 0
        '
        'ParameterGroup
        '
        Me.ParameterGroup.AllowTouchScroll = True
        Me.ParameterGroup.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.ParameterGroup.Appearance.Options.UseBackColor = True
        Me.ParameterGroup.AutoSize = True
        Me.ParameterGroup.Controls.Add(Me.L1IsLazyCheckEdit)
        Me.ParameterGroup.Controls.Add(Me.P10IsLazyCheckEdit)
        Me.ParameterGroup.Controls.Add(Me.P9IsLazyCheckEdit)
        Me.ParameterGroup.Controls.Add(Me.P8IsLazyCheckEdit)
        Me.ParameterGroup.Controls.Add(Me.P7IsLazyCheckEdit)
        Me.ParameterGroup.Controls.Add(Me.P6IsLazyCheckEdit)
        Me.ParameterGroup.Controls.Add(Me.P5IsLazyCheckEdit)
        Me.ParameterGroup.Controls.Add(Me.P4IsLazyCheckEdit)
        Me.ParameterGroup.Controls.Add(Me.P3IsLazyCheckEdit)
        Me.ParameterGroup.Controls.Add(Me.P2IsLazyCheckEdit)
        Me.ParameterGroup.Controls.Add(P10Label)
        Me.ParameterGroup.Controls.Add(Me.P10TextEdit)
        Me.ParameterGroup.Controls.Add(L1Label)
        Me.ParameterGroup.Controls.Add(P9Label)
        Me.ParameterGroup.Controls.Add(Me.P9TextEdit)
        Me.ParameterGroup.Controls.Add(P8Label)
        Me.ParameterGroup.Controls.Add(Me.P8TextEdit)
        Me.ParameterGroup.Controls.Add(P7Label)
        Me.ParameterGroup.Controls.Add(Me.P7TextEdit)
        Me.ParameterGroup.Controls.Add(P6Label)
        Me.ParameterGroup.Controls.Add(Me.P6TextEdit)
        Me.ParameterGroup.Controls.Add(P5Label)
        Me.ParameterGroup.Controls.Add(Me.P5TextEdit)
        Me.ParameterGroup.Controls.Add(P4Label)
        Me.ParameterGroup.Controls.Add(Me.P4TextEdit)
        Me.ParameterGroup.Controls.Add(P3Label)
        Me.ParameterGroup.Controls.Add(Me.P3TextEdit)
        Me.ParameterGroup.Controls.Add(P2Label)
        Me.ParameterGroup.Controls.Add(Me.P2TextEdit)
        Me.ParameterGroup.Controls.Add(Me.P1IsLazyCheckEdit)
        Me.ParameterGroup.Controls.Add(Label1)
        Me.ParameterGroup.Controls.Add(P1Label)
        Me.ParameterGroup.Controls.Add(Me.P1TextEdit)
        Me.ParameterGroup.Controls.Add(Me.L1TextEdit)
        Me.ParameterGroup.Location = New System.Drawing.Point(11, 183)
        Me.ParameterGroup.Name = "ParameterGroup"
        Me.ParameterGroup.Size = New System.Drawing.Size(397, 365)
        Me.ParameterGroup.TabIndex = 1
        Me.ParameterGroup.Text = "Parameters"
        '
        'L1IsLazyCheckEdit
        '
        Me.L1IsLazyCheckEdit.DataBindings.Add(New System.Windows.Forms.Binding("EditValue", Me.DDBBindingSource, "L1IsLazy", True))
        Me.L1IsLazyCheckEdit.Location = New System.Drawing.Point(337, 314)
        Me.L1IsLazyCheckEdit.Name = "L1IsLazyCheckEdit"
        Me.L1IsLazyCheckEdit.Properties.Caption = ""
        Me.L1IsLazyCheckEdit.Size = New System.Drawing.Size(24, 19)
        Me.L1IsLazyCheckEdit.TabIndex = 21
        '
        'P10IsLazyCheckEdit
        '
        Me.P10IsLazyCheckEdit.DataBindings.Add(New System.Windows.Forms.Binding("EditValue", Me.DDBBindingSource, "P10IsLazy", True))
        Me.P10IsLazyCheckEdit.Location = New System.Drawing.Point(337, 281)
        Me.P10IsLazyCheckEdit.Name = "P10IsLazyCheckEdit"
        Me.P10IsLazyCheckEdit.Properties.Caption = ""
        Me.P10IsLazyCheckEdit.Size = New System.Drawing.Size(33, 19)
        Me.P10IsLazyCheckEdit.TabIndex = 19
        '
        'P9IsLazyCheckEdit
        '
        Me.P9IsLazyCheckEdit.DataBindings.Add(New System.Windows.Forms.Binding("EditValue", Me.DDBBindingSource, "P9IsLazy", True))
        Me.P9IsLazyCheckEdit.Location = New System.Drawing.Point(337, 255)
        Me.P9IsLazyCheckEdit.Name = "P9IsLazyCheckEdit"
        Me.P9IsLazyCheckEdit.Properties.Caption = ""
        Me.P9IsLazyCheckEdit.Size = New System.Drawing.Size(33, 19)
        Me.P9IsLazyCheckEdit.TabIndex = 17
        '
        'P8IsLazyCheckEdit
        '
        Me.P8IsLazyCheckEdit.DataBindings.Add(New System.Windows.Forms.Binding("EditValue", Me.DDBBindingSource, "P8IsLazy", True))
        Me.P8IsLazyCheckEdit.Location = New System.Drawing.Point(337, 230)
        Me.P8IsLazyCheckEdit.Name = "P8IsLazyCheckEdit"
        Me.P8IsLazyCheckEdit.Properties.Caption = ""
        Me.P8IsLazyCheckEdit.Size = New System.Drawing.Size(33, 19)
        Me.P8IsLazyCheckEdit.TabIndex = 15
        '
        'P7IsLazyCheckEdit
        '
        Me.P7IsLazyCheckEdit.DataBindings.Add(New System.Windows.Forms.Binding("EditValue", Me.DDBBindingSource, "P7IsLazy", True))
        Me.P7IsLazyCheckEdit.Location = New System.Drawing.Point(337, 204)
        Me.P7IsLazyCheckEdit.Name = "P7IsLazyCheckEdit"
        Me.P7IsLazyCheckEdit.Properties.Caption = ""
        Me.P7IsLazyCheckEdit.Size = New System.Drawing.Size(33, 19)
        Me.P7IsLazyCheckEdit.TabIndex = 13
        '
        'P6IsLazyCheckEdit
        '
        Me.P6IsLazyCheckEdit.DataBindings.Add(New System.Windows.Forms.Binding("EditValue", Me.DDBBindingSource, "P6IsLazy", True))
        Me.P6IsLazyCheckEdit.Location = New System.Drawing.Point(337, 177)
        Me.P6IsLazyCheckEdit.Name = "P6IsLazyCheckEdit"
        Me.P6IsLazyCheckEdit.Properties.Caption = ""
        Me.P6IsLazyCheckEdit.Size = New System.Drawing.Size(33, 19)
        Me.P6IsLazyCheckEdit.TabIndex = 11
        '
        'P5IsLazyCheckEdit
        '
        Me.P5IsLazyCheckEdit.DataBindings.Add(New System.Windows.Forms.Binding("EditValue", Me.DDBBindingSource, "P5IsLazy", True))
        Me.P5IsLazyCheckEdit.Location = New System.Drawing.Point(337, 152)
        Me.P5IsLazyCheckEdit.Name = "P5IsLazyCheckEdit"
        Me.P5IsLazyCheckEdit.Properties.Caption = ""
        Me.P5IsLazyCheckEdit.Size = New System.Drawing.Size(33, 19)
        Me.P5IsLazyCheckEdit.TabIndex = 9
        '
        'P4IsLazyCheckEdit
        '
        Me.P4IsLazyCheckEdit.DataBindings.Add(New System.Windows.Forms.Binding("EditValue", Me.DDBBindingSource, "P4IsLazy", True))
        Me.P4IsLazyCheckEdit.Location = New System.Drawing.Point(337, 126)
        Me.P4IsLazyCheckEdit.Name = "P4IsLazyCheckEdit"
        Me.P4IsLazyCheckEdit.Properties.Caption = ""
        Me.P4IsLazyCheckEdit.Size = New System.Drawing.Size(33, 19)
        Me.P4IsLazyCheckEdit.TabIndex = 7
        '
        'P3IsLazyCheckEdit
        '
        Me.P3IsLazyCheckEdit.DataBindings.Add(New System.Windows.Forms.Binding("EditValue", Me.DDBBindingSource, "P3IsLazy", True))
        Me.P3IsLazyCheckEdit.Location = New System.Drawing.Point(337, 100)
        Me.P3IsLazyCheckEdit.Name = "P3IsLazyCheckEdit"
        Me.P3IsLazyCheckEdit.Properties.Caption = ""
        Me.P3IsLazyCheckEdit.Size = New System.Drawing.Size(33, 19)
        Me.P3IsLazyCheckEdit.TabIndex = 5
        '
        'P2IsLazyCheckEdit
        '
        Me.P2IsLazyCheckEdit.DataBindings.Add(New System.Windows.Forms.Binding("EditValue", Me.DDBBindingSource, "P2IsLazy", True))
        Me.P2IsLazyCheckEdit.Location = New System.Drawing.Point(337, 74)
        Me.P2IsLazyCheckEdit.Name = "P2IsLazyCheckEdit"
        Me.P2IsLazyCheckEdit.Properties.Caption = ""
        Me.P2IsLazyCheckEdit.Size = New System.Drawing.Size(33, 19)
        Me.P2IsLazyCheckEdit.TabIndex = 3
        '
        'P10TextEdit
        '
        Me.P10TextEdit.DataBindings.Add(New System.Windows.Forms.Binding("EditValue", Me.DDBBindingSource, "P10", True))
        Me.P10TextEdit.Location = New System.Drawing.Point(89, 281)
        Me.P10TextEdit.Name = "P10TextEdit"
        Me.P10TextEdit.Size = New System.Drawing.Size(171, 20)
        Me.P10TextEdit.TabIndex = 18
        '
        'P9TextEdit
        '
        Me.P9TextEdit.DataBindings.Add(New System.Windows.Forms.Binding("EditValue", Me.DDBBindingSource, "P9", True))
        Me.P9TextEdit.Location = New System.Drawing.Point(89, 255)
        Me.P9TextEdit.Name = "P9TextEdit"
        Me.P9TextEdit.Size = New System.Drawing.Size(171, 20)
        Me.P9TextEdit.TabIndex = 16
        '
        'P8TextEdit
        '
        Me.P8TextEdit.DataBindings.Add(New System.Windows.Forms.Binding("EditValue", Me.DDBBindingSource, "P8", True))
        Me.P8TextEdit.Location = New System.Drawing.Point(89, 229)
        Me.P8TextEdit.Name = "P8TextEdit"
        Me.P8TextEdit.Size = New System.Drawing.Size(171, 20)
        Me.P8TextEdit.TabIndex = 14
        '
        'P7TextEdit
        '
        Me.P7TextEdit.DataBindings.Add(New System.Windows.Forms.Binding("EditValue", Me.DDBBindingSource, "P7", True))
        Me.P7TextEdit.Location = New System.Drawing.Point(89, 203)
        Me.P7TextEdit.Name = "P7TextEdit"
        Me.P7TextEdit.Size = New System.Drawing.Size(171, 20)
        Me.P7TextEdit.TabIndex = 12
        '
        'P6TextEdit
        '
        Me.P6TextEdit.DataBindings.Add(New System.Windows.Forms.Binding("EditValue", Me.DDBBindingSource, "P6", True))
        Me.P6TextEdit.Location = New System.Drawing.Point(89, 177)
        Me.P6TextEdit.Name = "P6TextEdit"
        Me.P6TextEdit.Size = New System.Drawing.Size(171, 20)
        Me.P6TextEdit.TabIndex = 10
        '
        'P5TextEdit
        '
        Me.P5TextEdit.DataBindings.Add(New System.Windows.Forms.Binding("EditValue", Me.DDBBindingSource, "P5", True))
        Me.P5TextEdit.Location = New System.Drawing.Point(89, 151)
        Me.P5TextEdit.Name = "P5TextEdit"
        Me.P5TextEdit.Size = New System.Drawing.Size(171, 20)
        Me.P5TextEdit.TabIndex = 8
        '
        'P4TextEdit
        '
        Me.P4TextEdit.DataBindings.Add(New System.Windows.Forms.Binding("EditValue", Me.DDBBindingSource, "P4", True))
        Me.P4TextEdit.Location = New System.Drawing.Point(89, 125)
        Me.P4TextEdit.Name = "P4TextEdit"
        Me.P4TextEdit.Size = New System.Drawing.Size(171, 20)
        Me.P4TextEdit.TabIndex = 6
        '
        'P3TextEdit
        '
        Me.P3TextEdit.DataBindings.Add(New System.Windows.Forms.Binding("EditValue", Me.DDBBindingSource, "P3", True))
        Me.P3TextEdit.Location = New System.Drawing.Point(89, 99)
        Me.P3TextEdit.Name = "P3TextEdit"
        Me.P3TextEdit.Size = New System.Drawing.Size(171, 20)
        Me.P3TextEdit.TabIndex = 4
        '
        'P2TextEdit
        '
        Me.P2TextEdit.DataBindings.Add(New System.Windows.Forms.Binding("EditValue", Me.DDBBindingSource, "P2", True))
        Me.P2TextEdit.Location = New System.Drawing.Point(89, 73)
        Me.P2TextEdit.Name = "P2TextEdit"
        Me.P2TextEdit.Size = New System.Drawing.Size(171, 20)
        Me.P2TextEdit.TabIndex = 2
        '
        'P1IsLazyCheckEdit
        '
        Me.P1IsLazyCheckEdit.DataBindings.Add(New System.Windows.Forms.Binding("EditValue", Me.DDBBindingSource, "P1IsLazy", True))
        Me.P1IsLazyCheckEdit.Location = New System.Drawing.Point(337, 47)
        Me.P1IsLazyCheckEdit.Name = "P1IsLazyCheckEdit"
        Me.P1IsLazyCheckEdit.Properties.Caption = ""
        Me.P1IsLazyCheckEdit.Size = New System.Drawing.Size(33, 19)
        Me.P1IsLazyCheckEdit.TabIndex = 1
        '
        'P1TextEdit
        '
        Me.P1TextEdit.DataBindings.Add(New System.Windows.Forms.Binding("EditValue", Me.DDBBindingSource, "P1", True))
        Me.P1TextEdit.Location = New System.Drawing.Point(89, 47)
        Me.P1TextEdit.Name = "P1TextEdit"
        Me.P1TextEdit.Size = New System.Drawing.Size(171, 20)
        Me.P1TextEdit.TabIndex = 0
        '
        'L1TextEdit
        '
        Me.L1TextEdit.DataBindings.Add(New System.Windows.Forms.Binding("EditValue", Me.DDBBindingSource, "L1", True))
        Me.L1TextEdit.Location = New System.Drawing.Point(89, 307)
        Me.L1TextEdit.Name = "L1TextEdit"
        Me.L1TextEdit.Size = New System.Drawing.Size(228, 44)
        Me.L1TextEdit.TabIndex = 20
        Me.L1TextEdit.UseOptimizedRendering = True
        '
        'btnClose
        '
        Me.btnClose.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.UltraFlat
        Me.btnClose.ImageLocation = DevExpress.XtraEditors.ImageLocation.MiddleCenter
        Me.btnClose.Location = New System.Drawing.Point(367, 5)
        Me.btnClose.Margin = New System.Windows.Forms.Padding(5)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Padding = New System.Windows.Forms.Padding(5)
        Me.btnClose.Size = New System.Drawing.Size(41, 33)
        Me.btnClose.TabIndex = 1
        Me.btnClose.Text = "Close"
        '
        'btnGadgets
        '
        Me.btnGadgets.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.UltraFlat
        Me.btnGadgets.ImageLocation = DevExpress.XtraEditors.ImageLocation.MiddleCenter
        Me.btnGadgets.Location = New System.Drawing.Point(312, 5)
        Me.btnGadgets.Margin = New System.Windows.Forms.Padding(5)
        Me.btnGadgets.Name = "btnGadgets"
        Me.btnGadgets.Padding = New System.Windows.Forms.Padding(5)
        Me.btnGadgets.Size = New System.Drawing.Size(41, 33)
        Me.btnGadgets.TabIndex = 0
        Me.btnGadgets.Text = "Gadgets"
        '
        'DashboardSettingsLabel
        '
        Me.DashboardSettingsLabel.Appearance.Font = New System.Drawing.Font("Segoe UI", 15.0!)
        Me.DashboardSettingsLabel.Location = New System.Drawing.Point(3, 3)
        Me.DashboardSettingsLabel.Name = "DashboardSettingsLabel"
        Me.DashboardSettingsLabel.Padding = New System.Windows.Forms.Padding(5, 5, 0, 5)
        Me.DashboardSettingsLabel.Size = New System.Drawing.Size(177, 38)
        Me.DashboardSettingsLabel.TabIndex = 3
        Me.DashboardSettingsLabel.Text = "Dashboard Settings"
        '
        'SuspendLabel
        '
        SuspendLabel.AutoSize = True
        SuspendLabel.Location = New System.Drawing.Point(229, 79)
        SuspendLabel.Name = "SuspendLabel"
        SuspendLabel.Size = New System.Drawing.Size(52, 13)
        SuspendLabel.TabIndex = 8
        SuspendLabel.Text = "Suspend:"
        '
        'SuspendTextEdit
        '
        Me.SuspendTextEdit.DataBindings.Add(New System.Windows.Forms.Binding("EditValue", Me.DDBBindingSource, "Suspend", True))
        Me.SuspendTextEdit.Location = New System.Drawing.Point(287, 76)
        Me.SuspendTextEdit.Name = "SuspendTextEdit"
        Me.SuspendTextEdit.Size = New System.Drawing.Size(100, 20)
        Me.SuspendTextEdit.TabIndex = 3
        '
        'DDBSettings
        '
        Me.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.Appearance.Options.UseBackColor = True
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Controls.Add(Me.ParameterGroup)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.TitleGroup)
        Me.Controls.Add(Me.btnGadgets)
        Me.Controls.Add(Me.DashboardSettingsLabel)
        Me.Controls.Add(Me.DdbPageTextEdit)
        Me.Name = "DDBSettings"
        Me.Size = New System.Drawing.Size(416, 555)
        CType(Me.DDBBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TitleGroup, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TitleGroup.ResumeLayout(False)
        Me.TitleGroup.PerformLayout()
        CType(Me.EntitiesTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.OwnerTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GroupTextBox.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DescriptionTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DdbPageTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ParameterGroup, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ParameterGroup.ResumeLayout(False)
        Me.ParameterGroup.PerformLayout()
        CType(Me.L1IsLazyCheckEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.P10IsLazyCheckEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.P9IsLazyCheckEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.P8IsLazyCheckEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.P7IsLazyCheckEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.P6IsLazyCheckEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.P5IsLazyCheckEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.P4IsLazyCheckEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.P3IsLazyCheckEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.P2IsLazyCheckEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.P10TextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.P9TextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.P8TextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.P7TextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.P6TextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.P5TextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.P4TextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.P3TextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.P2TextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.P1IsLazyCheckEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.P1TextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.L1TextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SuspendTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents DDBBindingSource As BindingSource
    Friend WithEvents TitleGroup As DevExpress.XtraEditors.GroupControl
    Friend WithEvents EntitiesTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents OwnerTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents DescriptionTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents DdbPageTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents ParameterGroup As DevExpress.XtraEditors.GroupControl
    Friend WithEvents L1IsLazyCheckEdit As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents P10IsLazyCheckEdit As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents P9IsLazyCheckEdit As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents P8IsLazyCheckEdit As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents P7IsLazyCheckEdit As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents P6IsLazyCheckEdit As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents P5IsLazyCheckEdit As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents P4IsLazyCheckEdit As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents P3IsLazyCheckEdit As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents P2IsLazyCheckEdit As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents P10TextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents P9TextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents P8TextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents P7TextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents P6TextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents P5TextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents P4TextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents P3TextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents P2TextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents P1IsLazyCheckEdit As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents P1TextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents L1TextEdit As DevExpress.XtraEditors.MemoEdit
    Friend WithEvents DashboardSettingsLabel As DevExpress.XtraEditors.LabelControl
    Friend WithEvents btnClose As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnGadgets As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents GroupTextBox As DevExpress.XtraEditors.TextEdit
    Friend WithEvents SuspendTextEdit As DevExpress.XtraEditors.TextEdit
End Class
End Namespace
