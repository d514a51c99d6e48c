<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RangeSelector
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
        Me.ConfirmPanel = New DevExpress.XtraEditors.PanelControl
        Me.btnRefresh = New DevExpress.XtraEditors.SimpleButton
        Me.btnCancel = New DevExpress.XtraEditors.SimpleButton
        Me.btnOK = New DevExpress.XtraEditors.SimpleButton
        Me.FilterToLabel = New DevExpress.XtraEditors.LabelControl
        Me.FilterFromLabel = New DevExpress.XtraEditors.LabelControl
        Me.txtTo = New DevExpress.XtraEditors.TextEdit
        Me.txtFrom = New DevExpress.XtraEditors.TextEdit
        Me.GridEX1 = New DevExpress.XtraGrid.GridControl
        Me.GridView1 = New DevExpress.XtraGrid.Views.Grid.GridView
        Me.ConfirmPanel.SuspendLayout()
        CType(Me.GridEX1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ConfirmPanel
        '
        Me.ConfirmPanel.Controls.Add(Me.btnRefresh)
        Me.ConfirmPanel.Controls.Add(Me.btnCancel)
        Me.ConfirmPanel.Controls.Add(Me.btnOK)
        Me.ConfirmPanel.Controls.Add(Me.FilterToLabel)
        Me.ConfirmPanel.Controls.Add(Me.FilterFromLabel)
        Me.ConfirmPanel.Controls.Add(Me.txtTo)
        Me.ConfirmPanel.Controls.Add(Me.txtFrom)
        Me.ConfirmPanel.Dock = System.Windows.Forms.DockStyle.Right
        Me.ConfirmPanel.Location = New System.Drawing.Point(562, 0)
        Me.ConfirmPanel.Name = "ConfirmPanel"
        Me.ConfirmPanel.Size = New System.Drawing.Size(140, 440)
        Me.ConfirmPanel.TabIndex = 0
        '
        'btnRefresh
        '
        Me.btnRefresh.Location = New System.Drawing.Point(28, 244)
        Me.btnRefresh.Name = "btnRefresh"
        Me.btnRefresh.Size = New System.Drawing.Size(99, 25)
        Me.btnRefresh.TabIndex = 4
        Me.btnRefresh.Text = "&Refresh"
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(28, 184)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(99, 25)
        Me.btnCancel.TabIndex = 3
        Me.btnCancel.Text = "&Cancel"
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(28, 142)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(99, 27)
        Me.btnOK.TabIndex = 2
        Me.btnOK.Text = "&OK"
        '
        'FilterToLabel
        '
        Me.FilterToLabel.Location = New System.Drawing.Point(23, 69)
        Me.FilterToLabel.Name = "FilterToLabel"
        Me.FilterToLabel.Size = New System.Drawing.Size(52, 19)
        Me.FilterToLabel.TabIndex = 1
        Me.FilterToLabel.Text = "Code To"
        '
        'FilterFromLabel
        '
        Me.FilterFromLabel.Location = New System.Drawing.Point(20, 17)
        Me.FilterFromLabel.Name = "FilterFromLabel"
        Me.FilterFromLabel.Size = New System.Drawing.Size(65, 19)
        Me.FilterFromLabel.TabIndex = 1
        Me.FilterFromLabel.Text = "Code From "
        '
        'txtTo
        '
        Me.txtTo.Location = New System.Drawing.Point(28, 93)
        Me.txtTo.Name = "txtTo"
        Me.txtTo.Size = New System.Drawing.Size(100, 21)
        Me.txtTo.TabIndex = 1
        '
        'txtFrom
        '
        Me.txtFrom.Location = New System.Drawing.Point(28, 39)
        Me.txtFrom.Name = "txtFrom"
        Me.txtFrom.Size = New System.Drawing.Size(100, 21)
        Me.txtFrom.TabIndex = 0
        '
        'GridEX1
        '
        Me.GridEX1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GridEX1.Location = New System.Drawing.Point(0, 0)
        Me.GridEX1.MainView = Me.GridView1
        Me.GridEX1.Name = "GridEX1"
        Me.GridEX1.Size = New System.Drawing.Size(562, 440)
        Me.GridEX1.TabIndex = 0
        Me.GridEX1.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.GridView1})
        '
        'GridView1
        '
        Me.GridView1.GridControl = Me.GridEX1
        Me.GridView1.Name = "GridView1"
        '
        'RangeSelector
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(702, 440)
        Me.Controls.Add(Me.GridEX1)
        Me.Controls.Add(Me.ConfirmPanel)
        Me.Name = "RangeSelector"
        Me.Text = "SelectAnalCodeDlg"
        Me.ConfirmPanel.ResumeLayout(False)
        Me.ConfirmPanel.PerformLayout()
        CType(Me.GridEX1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ConfirmPanel As DevExpress.XtraEditors.PanelControl
    Friend WithEvents GridEX1 As DevExpress.XtraGrid.GridControl
    Friend WithEvents FilterToLabel As DevExpress.XtraEditors.LabelControl
    Friend WithEvents FilterFromLabel As DevExpress.XtraEditors.LabelControl
    Friend WithEvents txtTo As DevExpress.XtraEditors.TextEdit
    Friend WithEvents txtFrom As DevExpress.XtraEditors.TextEdit
    Friend WithEvents btnCancel As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnOK As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnRefresh As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents GridView1 As DevExpress.XtraGrid.Views.Grid.GridView
End Class
