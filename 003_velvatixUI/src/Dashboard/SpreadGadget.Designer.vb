Namespace Dashboard
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SpreadGadget
    Inherits UCGadget

    'Required by the Component Designer
    Private components As System.ComponentModel.IContainer

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Component Designer
    'It can be modified using the Component Designer.  Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me._Spread = New DevExpress.XtraSpreadsheet.SpreadsheetControl()
        CType(Me.GadgetRootPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GadgetRootPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'GadgetRootPanel
        '
        Me.GadgetRootPanel.Controls.Add(Me._Spread)
        Me.GadgetRootPanel.Size = New System.Drawing.Size(464, 381)
        '
        '_Spread
        '
        Me._Spread.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me._Spread.Dock = System.Windows.Forms.DockStyle.Fill
        Me._Spread.Location = New System.Drawing.Point(2, 2)
        Me._Spread.Name = "_Spread"
        Me._Spread.Size = New System.Drawing.Size(460, 377)
        Me._Spread.TabIndex = 0
        Me._Spread.Text = "SpreadsheetControl1"
        '
        'SpreadGadget
        '
        Me.Name = "SpreadGadget"
        Me.Size = New System.Drawing.Size(464, 381)
        CType(Me.GadgetRootPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GadgetRootPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents _Spread As DevExpress.XtraSpreadsheet.SpreadsheetControl

End Class
End Namespace
