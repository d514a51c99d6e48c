Namespace AzureServices

    ''' <summary>Uploads a local file to the cloud and gives back its address.</summary>
    Public Interface IAzureBlobUploadService
        Function UploadFile(pFileName As String) As String
    End Interface

    ''' <summary>Gives the local copy of a report or form template kept in the cloud.</summary>
    Public Interface IAzureTemplateService
        Function GetTemplateFile(pTemplateName As String) As String
    End Interface

    ''' <summary>Keeps the content of user forms in the cloud.</summary>
    Public Interface IAzureFormStorageService
        Sub SaveForm(pFormId As String, pContent As String)
        Function LoadForm(pFormId As String) As String
    End Interface

    ''' <summary>Keeps screen layouts in the cloud.</summary>
    Public Interface IAzureLayoutService
        Sub SaveLayout(pLayoutName As String, pLayout As String)
        Function LoadLayout(pLayoutName As String) As String
    End Interface

    ''' <summary>A registry of the one registered service of type T.</summary>
    Public MustInherit Class ServiceRegistry(Of T)
        Public Shared ReadOnly Property Service As T
        Public Shared Sub RegisterUIService(pService As T)
            _Service = pService
        End Sub
    End Class

    Public NotInheritable Class AzureBlobUploadService
        Inherits ServiceRegistry(Of IAzureBlobUploadService)
    End Class

    Public NotInheritable Class AzureTemplateService
        Inherits ServiceRegistry(Of IAzureTemplateService)
    End Class

    Public NotInheritable Class AzureFormStorageService
        Inherits ServiceRegistry(Of IAzureFormStorageService)
    End Class

    Public NotInheritable Class AzureLayoutService
        Inherits ServiceRegistry(Of IAzureLayoutService)
    End Class

End Namespace

Namespace DataServices

    ''' <summary>Stores files by name and gives back a local copy.</summary>
    Public Interface IFileStorageService
        Sub SaveFile(pName As String, pLocalFileName As String)
        Function GetFile(pName As String) As String
    End Interface

    Public NotInheritable Class FileStorageService
        Private Sub New()
        End Sub
        Public Shared ReadOnly Property Service As IFileStorageService
        Public Shared Sub RegisterService(pService As IFileStorageService)
            _Service = pService
        End Sub
    End Class

End Namespace
