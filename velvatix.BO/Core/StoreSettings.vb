Imports System.Configuration
Imports System.IO

Namespace BO

    ''' <summary>Where the business data, mails and cloud storage go: read from the program's appSettings
    ''' (keys velvatix.DataFolder, velvatix.MailPickupFolder, velvatix.SmtpHost, velvatix.MailFrom,
    ''' velvatix.AzureStorage); a program or a test may set them too.</summary>
    Public NotInheritable Class StoreSettings
        Private Sub New()
        End Sub

        Private Shared Function Setting(pKey As String, pDefault As String) As String
            Dim _value = ConfigurationManager.AppSettings("velvatix." & pKey)
            Return If(String.IsNullOrEmpty(_value), pDefault, Environment.ExpandEnvironmentVariables(_value))
        End Function

        ''' <summary>The folder of the data store; by default "data" beside the program.</summary>
        Public Shared Property DataFolder As String = Path.GetFullPath(Setting("DataFolder", Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data")))

        ''' <summary>Where mails are written as .eml files when no SMTP host is set; by default "mail" in the data folder.</summary>
        Public Shared Property MailPickupFolder As String = Path.GetFullPath(Setting("MailPickupFolder", Path.Combine(DataFolder, "mail")))

        Public Shared Property SmtpHost As String = Setting("SmtpHost", String.Empty)

        Public Shared Property MailFrom As String = Setting("MailFrom", "velvatix@localhost")

        ''' <summary>The Azure storage connection string; by default the local storage emulator (Azurite).</summary>
        Public Shared Property AzureStorage As String = Setting("AzureStorage", "UseDevelopmentStorage=true")
    End Class

End Namespace
