' Shows an error panel in one of two forms. The first is a blocked-function notice whose detail
' line is built from a caller's format string and arguments. The second is a command-unavailable
' notice that names the command's shortcut and shows its dumped arguments. Both forms fill the
' same two labels, with a 32-pixel icon centred above the text.
Option Explicit On
Imports velvatix.Helper

Public Class ErrorUC
    Inherits UCBase

    ''' <summary>
    ''' Only the blocked-function constructor sets this, so the command form gets the Not
    ''' Implemented fallback title.
    ''' </summary>
    Dim _title As String = String.Empty

    Public Sub New(ByVal stringFormat As String, ByVal ParamArray [params] As Object())
        Me.InitializeComponent()
        Me.LabelControl2.ImageAlignToText = DevExpress.XtraEditors.ImageAlignToText.TopCenter
        Me.LabelControl2.Appearance.Image = ResImg_DX("actions/cancel", 32)
        Me.LabelControl2.Text = String.Format("Security settings is blocking access to the function your are trying to use. Please contact your system admin")
        Me.LabelControl1.Text = String.Format(stringFormat, [params])
        Me._title = "Blocked function"
    End Sub

    Public Sub New(ByVal Args As velvatixCmdArgs)

        Me.InitializeComponent()

        Me.LabelControl2.ImageAlignToText = DevExpress.XtraEditors.ImageAlignToText.TopCenter
        Me.LabelControl2.Appearance.Image = ResImg_DX("support/question", 32)
        Me.LabelControl2.Text = String.Format("Command <b>{0}</b> is not available :(", Args.ShortCut)
        Me.LabelControl1.Text = Args.Dump

    End Sub

    Public Overrides ReadOnly Property PartTitle As String
        Get
            Return SatResourceProxy.ResStr(Helper.StrUtilities.Nz(Me._title, "Not Implemented"))
        End Get
    End Property

    Public Overrides Function GetIdValue() As Object
        ' Every instance returns the same fixed id, whichever constructor built it.
        Return "Error"
    End Function

    Private Sub LabelControl1_Click(sender As Object, e As System.EventArgs) Handles LabelControl1.Click

    End Sub

End Class
