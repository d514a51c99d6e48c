Imports System.IO
Imports System.IO.Compression
Imports Microsoft.WindowsAzure.Storage
Imports Microsoft.WindowsAzure.Storage.Table
Imports velvatix.BO

''' <summary>A fresh data folder, mail pickup folder and Azurite containers for each test; helpers to make .hmxz files.</summary>
Public MustInherit Class PublisherTestBase
    Implements IDisposable

    ''' <summary>Azurite's well-known development account on the tests' own ports (build.sh starts it).</summary>
    Private Const TestStorage As String = "DefaultEndpointsProtocol=http;AccountName=devstoreaccount1;" &
        "AccountKey=Eby8vdM02xNOcqFlqUwJPLlmEtlCDXJ1OUzFT50uSRZ6IFsuFq2UVErCz4I6tq/K1SZFPTOtr/KBHBeksoGMGw==;" &
        "BlobEndpoint=http://127.0.0.1:10100/devstoreaccount1;QueueEndpoint=http://127.0.0.1:10101/devstoreaccount1;" &
        "TableEndpoint=http://127.0.0.1:10102/devstoreaccount1;"

    ''' <summary>
    ''' Each instance gets its own GUID-named temp folder, so the data and mail of one test never
    ''' reach the next. The field initializer runs before the constructor body, which builds its
    ''' paths from this field.
    ''' </summary>
    Protected ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "pubtest_" & Guid.NewGuid().ToString("N"))

    ''' <summary>
    ''' The settings are shared statics, so every test rewrites them here before touching storage.
    ''' Clearing the repository container and the Subscribers table gives each test empty cloud
    ''' state, which is why the test collection must not run in parallel.
    ''' </summary>
    Protected Sub New()
        StoreSettings.DataFolder = Path.Combine(Folder, "data")
        StoreSettings.MailPickupFolder = Path.Combine(Folder, "mail")
        StoreSettings.AzureStorage = TestStorage
        ' Only the root folder is created here. The data and mail subfolders are left to the code
        ' under test, and Mails copes with the mail folder not existing.
        Directory.CreateDirectory(Folder)
        Dim _account = CloudStorageAccount.Parse(StoreSettings.AzureStorage)
        ' DeleteIfExists is a no-op when the container or table is absent, so the first run
        ' against fresh storage does not fail.
        _account.CreateCloudBlobClient().GetContainerReference("repository").DeleteIfExists()
        _account.CreateCloudTableClient().GetTableReference("Subscribers").DeleteIfExists()
    End Sub

    ''' <summary>A .hmxz (zip) whose Topics/ folder holds one XML file per (name, title, time).</summary>
    Protected Function MakeHelpFile(pName As String, ParamArray pTopics() As Tuple(Of String, String, Date)) As String
        Dim _file = Path.Combine(Folder, pName)
        Using _zip = ZipFile.Open(_file, ZipArchiveMode.Create)
            For Each _topic In pTopics
                Dim _entry = _zip.CreateEntry("Topics/" & _topic.Item1)
                ' Each topic's Date becomes its zip entry time. DateTimeOffset reads a Local or
                ' Unspecified date with the machine's local offset.
                _entry.LastWriteTime = New DateTimeOffset(_topic.Item3)
                Using _writer As New StreamWriter(_entry.Open())
                    ' The title is inserted as raw text without XML escaping. The body holds a
                    ' second, nested title, so a test that expects the topic's own title would
                    ' catch a reader picking up the inner one.
                    _writer.Write("<topic><title>" & _topic.Item2 & "</title><body><title>Inner</title></body></topic>")
                End Using
            Next
        End Using
        Return _file
    End Function

    Protected Shared Sub AddSubscriber(pMail As String, pCompany As String)
        Dim _table = CloudStorageAccount.Parse(StoreSettings.AzureStorage).CreateCloudTableClient().GetTableReference("Subscribers")
        ' CreateIfNotExists is needed because the constructor deleted the table.
        _table.CreateIfNotExists()
        ' All subscribers share the partition key "subscribers", with the mail address as row key,
        ' so adding the same address twice replaces the row instead of failing.
        Dim _entity As New DynamicTableEntity("subscribers", pMail)
        _entity.Properties("RegCompany") = New EntityProperty(pCompany)
        _table.Execute(TableOperation.InsertOrReplace(_entity))
    End Sub

    Protected Function Mails() As String()
        If Not Directory.Exists(StoreSettings.MailPickupFolder) Then Return New String() {}
        ' Only .eml files are read, and each is returned whole as text, so tests match addresses,
        ' subjects and topic ids by substring.
        Return Directory.GetFiles(StoreSettings.MailPickupFolder, "*.eml").Select(Function(f) File.ReadAllText(f)).ToArray()
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Try
            ' Deletion is recursive. An IOException, such as a file still held open, is swallowed
            ' so that cleanup cannot fail a test that passed.
            Directory.Delete(Folder, True)
        Catch ex As IOException
        End Try
    End Sub
End Class
