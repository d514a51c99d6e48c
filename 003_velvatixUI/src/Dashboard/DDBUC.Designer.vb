Namespace Dashboard
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DDBUC
    Inherits UCBase

    'UserControl 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    '注意:  以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。  
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.root = New DevExpress.XtraLayout.LayoutControl()
        Me.Root_Group = New DevExpress.XtraLayout.LayoutControlGroup()
        CType(Me.root, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Root_Group, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'root
        '
        Me.root.Dock = System.Windows.Forms.DockStyle.Fill
        Me.root.Location = New System.Drawing.Point(0, 0)
        Me.root.Name = "root"
        Me.root.Root = Me.Root_Group
        Me.root.Size = New System.Drawing.Size(929, 617)
        Me.root.TabIndex = 0
        Me.root.Text = "Root_Group"
        '
        'Root_Group
        '
        Me.Root_Group.CustomizationFormText = "Root_Group"
        Me.Root_Group.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.[True]
        Me.Root_Group.GroupBordersVisible = False
        Me.Root_Group.Location = New System.Drawing.Point(0, 0)
        Me.Root_Group.Name = "Root_Group"
        Me.Root_Group.Size = New System.Drawing.Size(929, 617)
        Me.Root_Group.Text = "Root_Group"
        Me.Root_Group.TextVisible = False
        '
        'DDBUC
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.root)
        Me.Name = "DDBUC"
        Me.Size = New System.Drawing.Size(929, 617)
        CType(Me.root, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Root_Group, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents root As DevExpress.XtraLayout.LayoutControl
    Friend WithEvents Root_Group As DevExpress.XtraLayout.LayoutControlGroup
End Class
End Namespace
