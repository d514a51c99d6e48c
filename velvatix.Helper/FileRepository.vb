Imports System.Configuration
Imports System.IO

''' <summary>The kinds of files a FileRepository keeps, each in its own sub-folder of the user's data folder.</summary>
Public Enum FileRepositorySubFolder
    SettingsDir
    Taxonomi
    Layouts
    Variables
    Backup
    Images
    Logs
End Enum

''' <summary>Where the program keeps its files.</summary>
''' <remarks>
''' Each user has a data folder: the setting velvatix.UserDataFolder, else "velvatix\&lt;user code&gt;" in the local
''' application data folder. Its sub-folders hold layouts, part variables, backups of imported files, cached images,
''' settings, taxonomies and logs. A repository instance stores texts by key in one sub-folder.
''' </remarks>
Public Class FileRepository

    Private ReadOnly _folder As String

    ''' <summary>A store of texts by key in the layout folder.</summary>
    Public Sub New()
        Me.New(FileRepositorySubFolder.Layouts)
    End Sub

    ''' <summary>A store of texts by key in the given sub-folder of the user's data folder.</summary>
    Public Sub New(pSubFolder As FileRepositorySubFolder)
        _folder = GetFolder(pSubFolder)
    End Sub

    ''' <summary>A new, unused file name in the temporary folder, with the given extension.</summary>
    Public Shared Function GetTempFileName(pExtension As String) As String
        Return Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & "." & pExtension.TrimStart("."c))
    End Function

#Region " Folders "
    Private Shared _userDataFolder As String

    ''' <summary>The current user's data folder (created when first asked for).</summary>
    Public Shared Property UserDataFolder As String
        Get
            If String.IsNullOrEmpty(_userDataFolder) Then
                Dim _setting = ConfigurationManager.AppSettings("velvatix.UserDataFolder")
                If String.IsNullOrWhiteSpace(_setting) Then
                    _userDataFolder = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "velvatix", SafeName(Context.velvatixContext.CurrentUserCode))
                Else
                    _userDataFolder = Path.GetFullPath(Environment.ExpandEnvironmentVariables(_setting))
                End If
            End If
            Directory.CreateDirectory(_userDataFolder)
            Return _userDataFolder
        End Get
        Set(value As String)
            _userDataFolder = value
        End Set
    End Property

    ''' <summary>The sub-folder of the user's data folder for that kind of files (created when missing).</summary>
    Public Shared Function GetFolder(pSubFolder As FileRepositorySubFolder) As String
        Dim _path = Path.Combine(UserDataFolder, pSubFolder.ToString())
        Directory.CreateDirectory(_path)
        Return _path
    End Function

    ''' <summary>The folder of the saved screen layouts.</summary>
    Public Shared Function GetLayOutFolder() As String
        Return GetFolder(FileRepositorySubFolder.Layouts)
    End Function

    ''' <summary>The full name of a layout file in the layout folder (its own sub-folders are created).</summary>
    Public Shared Function FullLayoutFileName(pLayoutName As String) As String
        Dim _file = Path.Combine(GetLayOutFolder(), pLayoutName.Replace("\"c, Path.DirectorySeparatorChar))
        Directory.CreateDirectory(Path.GetDirectoryName(_file))
        Return _file
    End Function

    ''' <summary>The folder of the saved part variables.</summary>
    Public Shared Function GetVariablesFolder() As String
        Return GetFolder(FileRepositorySubFolder.Variables)
    End Function

    ''' <summary>The folder where imported files are moved after they were saved.</summary>
    Public Shared Function GetBackupFolder() As String
        Return GetFolder(FileRepositorySubFolder.Backup)
    End Function

    ''' <summary>The folder of the images cached on this computer.</summary>
    Public Shared Function GetImageFolder() As String
        Return GetFolder(FileRepositorySubFolder.Images)
    End Function
#End Region

#Region " Images "
    Private Shared ReadOnly ImageExtensions As String() = {"", ".png", ".jpg", ".jpeg", ".gif", ".bmp", ".ico"}

    ''' <summary>The file of an image: pName itself when it is an existing file, else pName (with or without an image
    ''' extension) in the image folder; Nothing when there is none.</summary>
    Public Shared Function FindImageFile(pName As String, ParamArray pFolders() As String) As String
        If String.IsNullOrWhiteSpace(pName) Then Return Nothing
        If Path.IsPathRooted(pName) AndAlso File.Exists(pName) Then Return pName
        Dim _folders As New List(Of String) From {GetImageFolder()}
        If pFolders IsNot Nothing Then _folders.AddRange(pFolders)
        For Each _dir In _folders
            If Not Directory.Exists(_dir) Then Continue For
            For Each _ext In ImageExtensions
                Dim _file = Path.Combine(_dir, pName & _ext)
                If File.Exists(_file) Then Return _file
            Next
        Next
        Return Nothing
    End Function

    ''' <summary>The image of a file (a full name, or a name in the image folder); pDefault when there is no such image.</summary>
    Public Shared Function GetFileImage(pName As String, Optional pDefault As Image = Nothing) As Image
        Dim _file = FindImageFile(pName)
        If _file Is Nothing Then Return pDefault
        Try
            Using _stream As New FileStream(_file, FileMode.Open, FileAccess.Read)
                Return New Bitmap(Image.FromStream(_stream))
            End Using
        Catch ex As Exception
            TextLogger.Log("Image file {0} can not be read: {1}", _file, ex.Message)
            Return pDefault
        End Try
    End Function

    ''' <summary>Deletes the cached copies of an image (any extension) from the image folder.</summary>
    Public Shared Sub RemoveImageFromLocalFolder(pCode As String)
        If String.IsNullOrWhiteSpace(pCode) Then Return
        Dim _dir = GetImageFolder()
        For Each _ext In ImageExtensions
            Dim _file = Path.Combine(_dir, SafeName(pCode) & _ext)
            If File.Exists(_file) Then File.Delete(_file)
        Next
    End Sub
#End Region

#Region " Texts by key "
    Private Function KeyFile(pKey As String) As String
        Return Path.Combine(_folder, SafeName(pKey) & ".txt")
    End Function

    ''' <summary>Stores pText under pKey, compressed when pCompress (see Compressor).</summary>
    Public Sub SaveToRepository(pKey As String, pText As String, pCompress As Boolean)
        File.WriteAllText(KeyFile(pKey), If(pCompress, Compressor.Compress(If(pText, String.Empty)), If(pText, String.Empty)))
    End Sub

    ''' <summary>The text stored under pKey (decompressed when pCompressed); empty when nothing is stored.</summary>
    Public Function LoadFromRepository(pKey As String, pCompressed As Boolean) As String
        Dim _file = KeyFile(pKey)
        If Not File.Exists(_file) Then Return String.Empty
        Dim _text = File.ReadAllText(_file)
        Return If(pCompressed, Compressor.Decompress(_text), _text)
    End Function

    Public Function DataExists(pKey As String) As Boolean
        Return File.Exists(KeyFile(pKey))
    End Function
#End Region

    ''' <summary>The name with the characters a file name may not hold replaced by "_".</summary>
    Private Shared Function SafeName(pName As String) As String
        Dim _name = If(pName, String.Empty)
        For Each _c In Path.GetInvalidFileNameChars().Concat({"\"c, "/"c, ":"c, "*"c, "?"c})
            _name = _name.Replace(_c, "_"c)
        Next
        Return _name
    End Function

End Class
