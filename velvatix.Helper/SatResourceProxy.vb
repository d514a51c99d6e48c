Imports System.Globalization
Imports System.IO

''' <summary>Texts in the user's language, and the program's images and icons.</summary>
''' <remarks>
''' A text is looked up by its key (usually the English text itself): first in the user's vocabulary
''' (Vocabulary.&lt;LANG&gt;.xml in the user's SettingsDir folder), then in the program's translations
''' (Resources\Strings.&lt;LANG&gt;.xml beside the program); a key without translation is shown as it is.
''' Both files read: &lt;vocabulary&gt;&lt;item key="Ready"&gt;Sẵn sàng&lt;/item&gt;...&lt;/vocabulary&gt;.
''' Images are files named by their key in the user's Images folder or in Resources\Images beside the program.
''' </remarks>
Public Module SatResourceProxy

    Private ReadOnly _lock As New Object
    Private _language As String = StartLanguage()
    Private _userVocabulary As Dictionary(Of String, String)
    Private _translations As Dictionary(Of String, String)
    Private ReadOnly _images As New Dictionary(Of String, Image)(StringComparer.OrdinalIgnoreCase)

    ''' <summary>The language of the user interface culture; English for the invariant culture.</summary>
    Private Function StartLanguage() As String
        Dim _code = CultureInfo.CurrentUICulture.TwoLetterISOLanguageName.ToUpperInvariant()
        Return If(_code = "IV" OrElse _code.Length <> 2, "EN", _code)
    End Function

    ''' <summary>The two-letter code of the language texts are shown in (EN, VI, RU...); changing it reloads the texts.</summary>
    Public Property CurrentLanguage As String
        Get
            Return _language
        End Get
        Set(value As String)
            _language = If(String.IsNullOrWhiteSpace(value), "EN", value.Trim().ToUpperInvariant())
            InvalidateCache()
        End Set
    End Property

    ''' <summary>The folder of the program's own resources (translations and images).</summary>
    Public ReadOnly Property ResourceFolder As String
        Get
            Return Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Resources")
        End Get
    End Property

    ''' <summary>The file of the user's vocabulary in a language.</summary>
    Public Function VocabularyFileName(pLanguage As String) As String
        Return Path.Combine(FileRepository.GetFolder(FileRepositorySubFolder.SettingsDir), String.Format("Vocabulary.{0}.xml", pLanguage.ToUpperInvariant()))
    End Function

    ''' <summary>The user's own translations in the current language (key to text).</summary>
    Public ReadOnly Property UserVocabulary As Dictionary(Of String, String)
        Get
            SyncLock _lock
                If _userVocabulary Is Nothing Then _userVocabulary = ReadVocabulary(VocabularyFileName(_language))
                Return _userVocabulary
            End SyncLock
        End Get
    End Property

    Private Function Translations() As Dictionary(Of String, String)
        SyncLock _lock
            If _translations Is Nothing Then _translations = ReadVocabulary(Path.Combine(ResourceFolder, String.Format("Strings.{0}.xml", _language)))
            Return _translations
        End SyncLock
    End Function

    Private Function ReadVocabulary(pFile As String) As Dictionary(Of String, String)
        Dim _dic As New Dictionary(Of String, String)(StringComparer.Ordinal)
        If Not File.Exists(pFile) Then Return _dic
        Try
            For Each _item In XElement.Load(pFile).Elements("item")
                Dim _key = CStr(_item.Attribute("key"))
                If Not String.IsNullOrEmpty(_key) Then _dic(_key) = _item.Value
            Next
        Catch ex As Exception
            TextLogger.Log("Vocabulary {0} can not be read: {1}", pFile, ex.Message)
        End Try
        Return _dic
    End Function

    ''' <summary>The text of pKey in the current language; pKey itself when it has no translation.</summary>
    Public Function ResStr(pKey As String) As String
        If String.IsNullOrEmpty(pKey) Then Return String.Empty
        Dim _text As String = Nothing
        If UserVocabulary.TryGetValue(pKey, _text) AndAlso Not String.IsNullOrEmpty(_text) Then Return _text
        If Translations().TryGetValue(pKey, _text) AndAlso Not String.IsNullOrEmpty(_text) Then Return _text
        Return pKey
    End Function

    ''' <summary>The image named pKey; pDefault when there is none.</summary>
    Public Function ResImg(pKey As String, Optional pDefault As Image = Nothing) As Image
        If String.IsNullOrWhiteSpace(pKey) Then Return pDefault
        SyncLock _lock
            Dim _img As Image = Nothing
            If Not _images.TryGetValue(pKey, _img) Then
                _img = FileRepository.GetFileImage(If(FileRepository.FindImageFile(pKey, Path.Combine(ResourceFolder, "Images")), pKey), Nothing)
                _images(pKey) = _img
            End If
            Return If(_img, pDefault)
        End SyncLock
    End Function

    ''' <summary>The icon named pKey (an .ico file, or an image made into an icon); Nothing when there is none.</summary>
    Public Function ResIco(pKey As String) As Icon
        If String.IsNullOrWhiteSpace(pKey) Then Return Nothing
        Dim _file = FileRepository.FindImageFile(pKey, Path.Combine(ResourceFolder, "Images"))
        If _file Is Nothing Then Return Nothing
        Try
            If _file.EndsWith(".ico", StringComparison.OrdinalIgnoreCase) Then Return New Icon(_file)
            Dim _img = ResImg(pKey)
            If _img Is Nothing Then Return Nothing
            Using _bmp As New Bitmap(_img, 32, 32)
                Return Icon.FromHandle(_bmp.GetHicon())
            End Using
        Catch ex As Exception
            TextLogger.Log("Icon {0} can not be read: {1}", _file, ex.Message)
            Return Nothing
        End Try
    End Function

    ''' <summary>Forgets the loaded texts and images, so that they are read again (after the vocabulary or images changed).</summary>
    Public Sub InvalidateCache()
        SyncLock _lock
            _userVocabulary = Nothing
            _translations = Nothing
            _images.Clear()
        End SyncLock
    End Sub

End Module
