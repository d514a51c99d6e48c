Namespace Apps
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SkinUC
    Inherits UCBase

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
        Me.GalleryControl1 = New DevExpress.XtraBars.Ribbon.GalleryControl()
        Me.GalleryControlClient1 = New DevExpress.XtraBars.Ribbon.GalleryControlClient()
        CType(Me.GalleryControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GalleryControl1.SuspendLayout()
        Me.SuspendLayout()
        '
        'GalleryControl1
        '
        Me.GalleryControl1.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.GalleryControl1.Controls.Add(Me.GalleryControlClient1)
        Me.GalleryControl1.DesignGalleryGroupIndex = 0
        Me.GalleryControl1.DesignGalleryItemIndex = 0
        Me.GalleryControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GalleryControl1.Gallery.ShowItemText = True
        Me.GalleryControl1.Location = New System.Drawing.Point(0, 0)
        Me.GalleryControl1.Name = "GalleryControl1"
        Me.GalleryControl1.Size = New System.Drawing.Size(781, 493)
        Me.GalleryControl1.TabIndex = 0
        Me.GalleryControl1.Text = "GalleryControl1"
        '
        'GalleryControlClient1
        '
        Me.GalleryControlClient1.GalleryControl = Me.GalleryControl1
        Me.GalleryControlClient1.Location = New System.Drawing.Point(1, 1)
        Me.GalleryControlClient1.Size = New System.Drawing.Size(762, 491)
        '
        'SkinUC
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.GalleryControl1)
        Me.Name = "SkinUC"
        Me.Size = New System.Drawing.Size(781, 493)
        CType(Me.GalleryControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GalleryControl1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GalleryControl1 As DevExpress.XtraBars.Ribbon.GalleryControl
    Friend WithEvents GalleryControlClient1 As DevExpress.XtraBars.Ribbon.GalleryControlClient
End Class
End Namespace
