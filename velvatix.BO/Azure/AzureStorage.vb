Imports System.IO
Imports Microsoft.WindowsAzure.Storage
Imports Microsoft.WindowsAzure.Storage.Blob
Imports velvatix.Helper.AzureServices

Namespace BO.Azure

    ''' <summary>The storage account of StoreSettings.AzureStorage (Azurite on this machine) and its blob containers.</summary>
    Friend Module AzureAccount
        Friend Function Account() As CloudStorageAccount
            Return CloudStorageAccount.Parse(StoreSettings.AzureStorage)
        End Function

        ''' <summary>The container of that name (lower-cased, as Azure requires), created when missing.</summary>
        Friend Function Container(pName As String) As CloudBlobContainer
            Dim _container = Account().CreateCloudBlobClient().GetContainerReference(pName.ToLowerInvariant())
            _container.CreateIfNotExists()
            Return _container
        End Function

        Friend Function ReadText(pContainer As String, pBlobName As String) As String
            Dim _blob = Container(pContainer).GetBlockBlobReference(pBlobName)
            Return If(_blob.Exists(), _blob.DownloadText(), String.Empty)
        End Function

        Friend Sub WriteText(pContainer As String, pBlobName As String, pText As String)
            Container(pContainer).GetBlockBlobReference(pBlobName).UploadText(pText)
        End Sub

        ''' <summary>Copies the blob into a new temporary file; an empty name when there is no such blob.</summary>
        Friend Function DownloadToTempFile(pContainer As String, pBlobName As String) As String
            Dim _blob = Container(pContainer).GetBlockBlobReference(pBlobName)
            If Not _blob.Exists() Then Return String.Empty
            Dim _file = FileRepository.GetTempFileName(Path.GetExtension(pBlobName).TrimStart("."c))
            _blob.DownloadToFile(_file, FileMode.Create)
            Return _file
        End Function
    End Module

    ''' <summary>Uploads files into the blob container "uploads".</summary>
    Public Class AzureStorage
        Implements IAzureBlobUploadService

        Public Function UploadFile(pFileName As String) As String Implements IAzureBlobUploadService.UploadFile
            Dim _blob = Container("uploads").GetBlockBlobReference(Path.GetFileName(pFileName))
            _blob.UploadFromFile(pFileName)
            Return _blob.Uri.ToString()
        End Function
    End Class

    ''' <summary>Templates kept in the blob container "templates".</summary>
    Public Class CloudTemplateService
        Implements IAzureTemplateService

        Public Function GetTemplateFile(pTemplateName As String) As String Implements IAzureTemplateService.GetTemplateFile
            Return DownloadToTempFile("templates", pTemplateName)
        End Function
    End Class

    ''' <summary>User forms kept as text in the blob container "forms".</summary>
    Public Class CloudFormStorageService
        Implements IAzureFormStorageService

        Public Sub SaveForm(pFormId As String, pContent As String) Implements IAzureFormStorageService.SaveForm
            WriteText("forms", pFormId, pContent)
        End Sub

        Public Function LoadForm(pFormId As String) As String Implements IAzureFormStorageService.LoadForm
            Return ReadText("forms", pFormId)
        End Function
    End Class

    ''' <summary>Screen layouts kept as text in the blob container "layouts".</summary>
    Public Class CloudLayoutService
        Implements IAzureLayoutService

        Public Sub SaveLayout(pLayoutName As String, pLayout As String) Implements IAzureLayoutService.SaveLayout
            WriteText("layouts", pLayoutName, pLayout)
        End Sub

        Public Function LoadLayout(pLayoutName As String) As String Implements IAzureLayoutService.LoadLayout
            Return ReadText("layouts", pLayoutName)
        End Function
    End Class

    ''' <summary>Files kept in one blob container, their names under a prefix.</summary>
    Public Class BlobService
        Implements DataServices.IFileStorageService

        Private ReadOnly _prefix As String
        Private ReadOnly _container As String

        Public Sub New(pPrefix As String, pContainer As String)
            _prefix = pPrefix
            _container = pContainer
        End Sub

        Public Sub SaveFile(pName As String, pLocalFileName As String) Implements DataServices.IFileStorageService.SaveFile
            Container(_container).GetBlockBlobReference(_prefix & pName).UploadFromFile(pLocalFileName)
        End Sub

        Public Function GetFile(pName As String) As String Implements DataServices.IFileStorageService.GetFile
            Return DownloadToTempFile(_container, _prefix & pName)
        End Function
    End Class

    ''' <summary>Named text values kept as blobs in the container "repository", their names under a scope.</summary>
    Public Class Repository
        Private ReadOnly _scope As String

        Public Sub New(pScope As String)
            _scope = pScope
        End Sub

        ''' <summary>The stored value; when there is none, an empty text, or an error if pThrowIfMissing.</summary>
        Public Function LoadFromRepository(pKey As String, pThrowIfMissing As Boolean) As String
            Dim _value = ReadText("repository", _scope & pKey)
            If _value.Length = 0 AndAlso pThrowIfMissing Then Throw New KeyNotFoundException(String.Format("{0} is not in the repository.", pKey))
            Return _value
        End Function

        Public Sub SaveToRepository(pKey As String, pValue As String)
            WriteText("repository", _scope & pKey, pValue)
        End Sub
    End Class

End Namespace
