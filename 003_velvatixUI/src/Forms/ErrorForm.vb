' Stands in for a form that could not be rendered. It keeps the exception and form info from its
' constructor. Instead of field editors, its AddFormControl builds just two labels inside the
' layout control: a large heading naming the form's description and code, and the exception dump
' beneath it.
Imports velvatix.UI.Forms
Imports velvatix.BO.Forms
Imports DevExpress.XtraEditors
Imports DevExpress.XtraLayout
Imports velvatix.Helper
Imports DevExpress.Utils
Namespace Forms
Public Class ErrorForm
    Inherits UserForm
    Private _ex As Exception
    Public Sub New(
               ex As Exception, pFormInfo As BO.PBFInfo)
        InitializeComponent()
        _ex = ex
        _pbfInfo = pFormInfo
    End Sub
    ''' <summary>
    ''' MyBase.AddFormControl is not called, so only these two labels appear on the form.
    ''' </summary>
    Protected Overrides Sub AddFormControl()
        Me.LabelControl1 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl2 = New DevExpress.XtraEditors.LabelControl()
        Me.FLC.Controls.Add(Me.LabelControl1)
        Me.FLC.Controls.Add(Me.LabelControl2)
        Me.LabelControl2.AllowHtmlString = True
        Me.LabelControl2.Appearance.Font = New System.Drawing.Font("Segoe UI", 14.0!)
        Me.LabelControl2.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
        Me.LabelControl2.Appearance.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Center
        Me.LabelControl2.Name = "LabelControl2"
        Me.LabelControl2.StyleController = Me.FLC
        Me.LabelControl2.ImageAlignToText = DevExpress.XtraEditors.ImageAlignToText.LeftCenter
        Me.LabelControl2.Appearance.Image = Localization.ResImg_DX("support/question", 32)
        ' The bold tags render because AllowHtmlString is set on this label.
        Me.LabelControl2.Text = String.Format("Can not render Form <b>{0} ({1})</b>", _pbfInfo.Descriptn, _pbfInfo.Code)
        Dim sb = String.Empty
        ' The text left in sb by Dump becomes the body label's text.
        _ex.Dump(sb)
        Me.LabelControl1.Text = sb
        Me.LabelControl1.AllowHtmlString = True
        Me.LabelControl1.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
        Me.LabelControl1.Appearance.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Top
        Me.LabelControl1.Name = "LabelControl1"
        Me.LabelControl1.StyleController = Me.FLC
        Me.LabelControl1.TabIndex = 4
        ' The heading's item is added first, so it precedes the details item in the layout.
        Me.LayoutControlItem2 = Me.FLC.AddItem()
        Me.LayoutControlItem1 = Me.FLC.AddItem()
        Me.LayoutControlItem1.Control = Me.LabelControl1
        Me.LayoutControlItem1.Name = "LayoutControlItem1"
        Me.LayoutControlItem1.SizeConstraintsType = DevExpress.XtraLayout.SizeConstraintsType.Default
        Me.LayoutControlItem1.ControlAlignment = System.Drawing.ContentAlignment.MiddleCenter
        Me.LayoutControlItem1.TextVisible = False

        Me.LayoutControlItem2.Control = Me.LabelControl2
        Me.LayoutControlItem2.Name = "LayoutControlItem2"
        Me.LayoutControlItem2.SizeConstraintsType = DevExpress.XtraLayout.SizeConstraintsType.Default
        Me.LayoutControlItem2.ControlAlignment = System.Drawing.ContentAlignment.MiddleCenter
        Me.LayoutControlItem2.TextVisible = False

    End Sub

End Class
End Namespace
