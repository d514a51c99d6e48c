<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class StartForm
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

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.PanelCommand = New System.Windows.Forms.Panel()
        Me.txtCommand = New System.Windows.Forms.TextBox()
        Me.btnRun = New System.Windows.Forms.Button()
        Me.lblCommand = New System.Windows.Forms.Label()
        Me.TilesHost = New System.Windows.Forms.ContainerControl()
        Me.lvAlerts = New System.Windows.Forms.ListView()
        Me.colAlertCaption = New System.Windows.Forms.ColumnHeader()
        Me.colAlertText = New System.Windows.Forms.ColumnHeader()
        Me.DocumentManager1 = New DevExpress.XtraBars.Docking2010.DocumentManager(Me.components)
        Me.WindowsUIView1 = New DevExpress.XtraBars.Docking2010.Views.WindowsUI.WindowsUIView()
        Me.HomeTiles = New DevExpress.XtraBars.Docking2010.Views.WindowsUI.TileContainer()
        Me.PanelCommand.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelCommand
        '
        Me.PanelCommand.Controls.Add(Me.txtCommand)
        Me.PanelCommand.Controls.Add(Me.btnRun)
        Me.PanelCommand.Controls.Add(Me.lblCommand)
        Me.PanelCommand.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelCommand.Name = "PanelCommand"
        Me.PanelCommand.Padding = New System.Windows.Forms.Padding(4)
        Me.PanelCommand.Size = New System.Drawing.Size(984, 30)
        '
        'lblCommand
        '
        Me.lblCommand.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblCommand.Name = "lblCommand"
        Me.lblCommand.Size = New System.Drawing.Size(70, 22)
        Me.lblCommand.Text = "Command"
        Me.lblCommand.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtCommand
        '
        Me.txtCommand.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtCommand.Name = "txtCommand"
        Me.txtCommand.TabIndex = 0
        '
        'btnRun
        '
        Me.btnRun.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnRun.Name = "btnRun"
        Me.btnRun.Size = New System.Drawing.Size(60, 22)
        Me.btnRun.TabIndex = 1
        Me.btnRun.Text = "Go"
        '
        'lvAlerts
        '
        Me.lvAlerts.Activation = System.Windows.Forms.ItemActivation.OneClick
        Me.lvAlerts.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colAlertCaption, Me.colAlertText})
        Me.lvAlerts.Dock = System.Windows.Forms.DockStyle.Right
        Me.lvAlerts.FullRowSelect = True
        Me.lvAlerts.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.lvAlerts.Name = "lvAlerts"
        Me.lvAlerts.Size = New System.Drawing.Size(320, 500)
        Me.lvAlerts.View = System.Windows.Forms.View.Details
        '
        'colAlertCaption
        '
        Me.colAlertCaption.Text = "Alert"
        Me.colAlertCaption.Width = 90
        '
        'colAlertText
        '
        Me.colAlertText.Text = ""
        Me.colAlertText.Width = 225
        '
        'TilesHost
        '
        Me.TilesHost.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TilesHost.Name = "TilesHost"
        '
        'DocumentManager1
        '
        Me.DocumentManager1.ContainerControl = Me.TilesHost
        Me.DocumentManager1.View = Me.WindowsUIView1
        '
        'WindowsUIView1
        '
        Me.WindowsUIView1.ContentContainers.AddRange(New DevExpress.XtraBars.Docking2010.Views.WindowsUI.IContentContainer() {Me.HomeTiles})
        '
        'HomeTiles
        '
        Me.HomeTiles.Name = "HomeTiles"
        Me.HomeTiles.Caption = "Phoebus"
        '
        'StartForm
        '
        Me.AcceptButton = Me.btnRun
        Me.ClientSize = New System.Drawing.Size(984, 561)
        Me.Controls.Add(Me.TilesHost)
        Me.Controls.Add(Me.lvAlerts)
        Me.Controls.Add(Me.PanelCommand)
        Me.Name = "StartForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Phoebus"
        Me.PanelCommand.ResumeLayout(False)
        Me.PanelCommand.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PanelCommand As System.Windows.Forms.Panel
    Friend WithEvents lblCommand As System.Windows.Forms.Label
    Friend WithEvents txtCommand As System.Windows.Forms.TextBox
    Friend WithEvents btnRun As System.Windows.Forms.Button
    Friend WithEvents TilesHost As System.Windows.Forms.ContainerControl
    Friend WithEvents lvAlerts As System.Windows.Forms.ListView
    Friend WithEvents colAlertCaption As System.Windows.Forms.ColumnHeader
    Friend WithEvents colAlertText As System.Windows.Forms.ColumnHeader
    Friend WithEvents DocumentManager1 As DevExpress.XtraBars.Docking2010.DocumentManager
    Friend WithEvents WindowsUIView1 As DevExpress.XtraBars.Docking2010.Views.WindowsUI.WindowsUIView
    Friend WithEvents HomeTiles As DevExpress.XtraBars.Docking2010.Views.WindowsUI.TileContainer
End Class
