' Lets the user choose the interface language from a three-image slider, and sends each choice to
' the host as a "lang" command with code VI, RU or EN. On load the slider is filled, the
' vocabulary is fetched, and DetectCulture moves the slider to the current language. A "Setup"
' command opens the vocabulary part instead. The load routine, DetectCulture and the index-changed
' handler all rely on the same image order (0 Vietnamese, 1 Russian, 2 English), so adding or
' reordering images means changing all three.
Namespace Apps
Public Class LanguageUC

    Public Overrides Function KeepUC() As Boolean
        Return True
    End Function

    Public Overrides ReadOnly Property PartTitle As String
        Get
            Return velvatix.Helper.SatResourceProxy.ResStr("Language")
        End Get
    End Property

    Public Sub New(ByVal Args As velvatix.Helper.velvatixCmdArgs)

        ' This call is required by the designer.
        InitializeComponent()
        _args = Args
    End Sub

    Private Sub LanguageUC_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The same 128x128 bitmap is passed to all three GetImg calls.
        Dim bmp As Bitmap = New Bitmap(128, 128)
        ImageSlider1.Images.Add(velvatix.BO.ResourceProxy.GetImg("vietnamese", bmp))
        ImageSlider1.Images.Add(velvatix.BO.ResourceProxy.GetImg("russian", bmp))
        ImageSlider1.Images.Add(velvatix.BO.ResourceProxy.GetImg("english", bmp))
        ImageSlider1.StyleController = Nothing
        ImageSlider1.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder

        ' The vocabulary (seeded at first start) writes the texts of each language.
        velvatix.BO.PS.VOCAs.GetVOCAs()
        ' This runs after the images are added, so indexes 0 to 2 already exist when the slider is
        ' positioned.
        DetectCulture()

    End Sub

    Private Sub DetectCulture()
        ' The language chosen last ("lang" sets SatResourceProxy.CurrentLanguage; at start it is the culture's).
        Dim culture As String = velvatix.Helper.SatResourceProxy.CurrentLanguage
        ' Matching is exact in all upper or all lower case. "Ru", any other code and an empty
        ' value all fall through to English.
        Select Case culture
            Case "RU", "ru"
                ImageSlider1.SetCurrentImageIndex(1)
                LabelControl1.Text = "Руский язык"
            Case "VI", "vi"
                ImageSlider1.SetCurrentImageIndex(0)
                LabelControl1.Text = "Tiếng việt"
            Case Else
                ImageSlider1.SetCurrentImageIndex(2)
                LabelControl1.Text = "English"
        End Select
    End Sub

    Protected Overrides Sub RouteCommand(cmd As String)
        Try
            Select Case cmd
                Case "Setup"
                    ' "Setup" opens the vocabulary as a part. Other commands go to the base class,
                    ' and any exception is reported through SendMsg instead of propagating.
                    Me.SendCmd(New velvatix.Helper.velvatixCmdArgs("VOCA") With {.IsUCPart = True}, Nothing)
                Case Else
                    MyBase.RouteCommand(cmd)
            End Select
        Catch ex As Exception
            SendMsg(ex)
        End Try
    End Sub

    Private Sub ImageSlider1_CurrentImageIndexChanged(sender As Object, e As DevExpress.XtraEditors.Controls.ImageSliderCurrentImageIndexChangedEventArgs) Handles ImageSlider1.CurrentImageIndexChanged
        ' Any index other than 0 or 1, for example 2, is treated as English.
        Dim p As Integer = e.CurrentIndex
        If p = 0 Then
            LabelControl1.Text = "Tiếng việt"
            Me.SendCmd(New velvatix.Helper.velvatixCmdArgs("lang", "VI"), Nothing)
        ElseIf p = 1 Then
            LabelControl1.Text = "Руский язык"
            Me.SendCmd(New velvatix.Helper.velvatixCmdArgs("lang", "RU"), Nothing)
        Else
            LabelControl1.Text = "English"
            Me.SendCmd(New velvatix.Helper.velvatixCmdArgs("lang", "EN"), Nothing)
        End If
    End Sub
End Class
End Namespace
