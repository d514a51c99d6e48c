' Stand-in for DevExpress.XtraSplashScreen: the default wait form is a small top-most window showing a caption
' and a description.
Imports System.Windows.Forms

Namespace DevExpress.XtraSplashScreen

    Partial Public Class SplashScreenManager
        Private Shared _default As SplashScreenManager
        Private _form As Form
        Private _caption As Label
        Private _description As Label

        ''' <summary>The manager of the default wait form; Nothing until a wait form was first shown.</summary>
        Public Shared ReadOnly Property [Default] As SplashScreenManager
            Get
                Return _default
            End Get
        End Property

        Public ReadOnly Property IsSplashFormVisible As Boolean
            Get
                Return _form IsNot Nothing AndAlso Not _form.IsDisposed AndAlso _form.Visible
            End Get
        End Property

        ''' <summary>Shows the default wait form, or updates its texts when it is already shown.</summary>
        Public Shared Sub ShowDefaultWaitForm(caption As String, description As String)
            If _default Is Nothing Then _default = New SplashScreenManager
            _default.Show(caption, description)
        End Sub

        Public Shared Sub CloseDefaultWaitForm()
            If _default Is Nothing OrElse _default._form Is Nothing Then Exit Sub
            _default._form.Close()
            _default._form.Dispose()
            _default._form = Nothing
        End Sub

        Public Sub SetWaitFormCaption(caption As String)
            If _caption Is Nothing Then Exit Sub
            _caption.Text = caption
            _form?.Refresh()
        End Sub

        Public Sub SetWaitFormDescription(description As String)
            If _description Is Nothing Then Exit Sub
            _description.Text = description
            _form?.Refresh()
        End Sub

        Private Sub Show(caption As String, description As String)
            If Not IsSplashFormVisible Then
                ' The wait form is created and shown on the calling thread, so it repaints only
                ' when that thread pumps messages or Refresh runs; DevExpress shows its wait form
                ' on a thread of its own.
                _form = New Form With {.FormBorderStyle = FormBorderStyle.FixedToolWindow, .Text = "Please wait",
                    .StartPosition = FormStartPosition.CenterScreen, .Size = New System.Drawing.Size(320, 110),
                    .TopMost = True, .ShowInTaskbar = False, .Padding = New Padding(10)}
                _caption = New Label With {.Dock = DockStyle.Top, .Height = 28,
                    .Font = New System.Drawing.Font(SystemFonts.DefaultFont.FontFamily, 11, System.Drawing.FontStyle.Bold)}
                _description = New Label With {.Dock = DockStyle.Fill}
                _form.Controls.Add(_description)
                _form.Controls.Add(_caption)
                _form.Show()
            End If
            SetWaitFormCaption(caption)
            SetWaitFormDescription(description)
        End Sub
    End Class

End Namespace
