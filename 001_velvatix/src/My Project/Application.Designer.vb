Namespace My

    ''' <summary>The program starts with the shell (StartForm), which stores itself as "theStartForm".</summary>
    Partial Friend Class MyApplication

        Public Sub New()
            MyBase.New(Global.Microsoft.VisualBasic.ApplicationServices.AuthenticationMode.Windows)
            Me.IsSingleInstance = False
            Me.EnableVisualStyles = True
            Me.SaveMySettingsOnExit = True
            Me.ShutdownStyle = Global.Microsoft.VisualBasic.ApplicationServices.ShutdownMode.AfterMainFormCloses
        End Sub

        Protected Overrides Sub OnCreateMainForm()
            My.Forms.StartForm.CommandLine = Me.CommandLineArgs
            Me.MainForm = My.Forms.StartForm
            ' An error in a part's event shows in the shell's alerts instead of ending the program.
            AddHandler Global.System.Windows.Forms.Application.ThreadException,
                Sub(sender, e) My.Forms.StartForm.Alert(velvatix.Helper.spcExtensions.CreateVelvatixCmdArg(e.Exception))
        End Sub

    End Class

End Namespace
