Imports System.IO
Imports System.Text.RegularExpressions

Namespace BO

    ''' <summary>
    ''' A key/value "server store" kept as one file per key under &lt;data folder&gt;\&lt;store&gt;\&lt;category&gt;\.
    ''' Values are text; a key's file name is the key with characters a file name cannot hold replaced by "_".
    ''' </summary>
    Public MustInherit Class KeyValueStore
        Private ReadOnly _folder As String

        Protected Sub New(pStore As String, pCategory As String)
            _folder = Path.Combine(StoreSettings.DataFolder, pStore, If(String.IsNullOrEmpty(pCategory), "default", pCategory))
        End Sub

        Protected Function KeyFile(pKey As String) As String
            Dim _name = Regex.Replace(If(pKey, String.Empty), "[^\w\-\.]", "_")
            Return Path.Combine(_folder, _name & ".txt")
        End Function

        Protected Function ReadValue(pKey As String) As String
            Dim _file = KeyFile(pKey)
            Return If(File.Exists(_file), File.ReadAllText(_file), String.Empty)
        End Function

        Protected Sub WriteValue(pKey As String, pValue As String)
            Directory.CreateDirectory(_folder)
            File.WriteAllText(KeyFile(pKey), If(pValue, String.Empty))
        End Sub

        ''' <summary>True when a value is stored under the key.</summary>
        Public Function DataExists(pKey As String) As Boolean
            Return File.Exists(KeyFile(pKey))
        End Function

        Public Sub DeleteItem(pKey As String)
            Dim _file = KeyFile(pKey)
            If File.Exists(_file) Then File.Delete(_file)
        End Sub
    End Class

    ''' <summary>
    ''' The repository of layouts and settings per user (RFMSC): each key may also be filed under a lookup code, so all
    ''' layouts of one kind ("Grid_", "Pivot_C"...) can be listed. The Boolean of Save/Load is "for all users": then the
    ''' value is stored under the shared user "_all" instead of the current user.
    ''' </summary>
    Public Class RFMSCRepository
        Inherits KeyValueStore

        Public Sub New()
            Me.New("RF")
        End Sub

        ''' <summary>A repository of one category (e.g. "GA4" gadget layouts, "GAD" gadget defaults).</summary>
        Public Sub New(pCategory As String)
            MyBase.New("RFMSC", pCategory)
        End Sub

        Private Shared Function UserKey(pKey As String, pForAllUsers As Boolean) As String
            Dim _user = If(pForAllUsers, "_all", Helper.Context.velvatixContext.CurrentUserCode)
            Return String.Format("{0}@{1}", pKey, If(String.IsNullOrEmpty(_user), "_all", _user))
        End Function

        ''' <summary>The value stored under the key (the user's own first, then the shared one); empty when none.</summary>
        Public Function LoadFromRepository(pKey As String, pForAllUsers As Boolean) As String
            Dim _own = UserKey(pKey, pForAllUsers)
            If DataExists(_own) Then Return ReadValue(_own)
            Dim _shared = UserKey(pKey, True)
            If DataExists(_shared) Then Return ReadValue(_shared)
            Return ReadValue(pKey)
        End Function

        Public Sub SaveToRepository(pKey As String, pValue As String, pForAllUsers As Boolean)
            WriteValue(UserKey(pKey, pForAllUsers), pValue)
            WriteValue(pKey, pValue)
        End Sub

        ''' <summary>Saves the value and files the key under the lookup code (a list kept as the lookup's own value).</summary>
        Public Sub SaveToRepositoryWithLookup(pKey As String, pValue As String, pForAllUsers As Boolean, pLookup As String)
            SaveToRepository(pKey, pValue, pForAllUsers)
            If String.IsNullOrEmpty(pLookup) Then Return
            WriteValue("lookupof_" & pKey, pLookup)
            Dim _lookupKey = "lookup_" & pLookup
            Dim _keys = ReadValue(_lookupKey).Split({vbLf}, StringSplitOptions.RemoveEmptyEntries).ToList()
            If Not _keys.Contains(pKey) Then
                _keys.Add(pKey)
                WriteValue(_lookupKey, String.Join(vbLf, _keys))
            End If
        End Sub

        ''' <summary>The lookup code the key was filed under; empty when none.</summary>
        Public Function ReadLookup(pKey As String) As String
            Return ReadValue("lookupof_" & pKey)
        End Function

        ''' <summary>The keys filed under a lookup code.</summary>
        Public Function GetKeysByLookup(pLookup As String) As List(Of String)
            Return ReadValue("lookup_" & pLookup).Split({vbLf}, StringSplitOptions.RemoveEmptyEntries).ToList()
        End Function

        Public Overloads Function DataExists(pKey As String) As Boolean
            Return MyBase.DataExists(UserKey(pKey, False)) OrElse MyBase.DataExists(UserKey(pKey, True)) OrElse MyBase.DataExists(pKey)
        End Function

        Public Overloads Sub DeleteItem(pKey As String)
            MyBase.DeleteItem(UserKey(pKey, False))
            MyBase.DeleteItem(pKey)
        End Sub
    End Class

    ''' <summary>Settings kept "in the registry" of the program: here a key/value store per user in the data folder.</summary>
    Public Class RegRepository
        Inherits KeyValueStore

        Public Sub New()
            MyBase.New("Registry", Helper.Context.velvatixContext.CurrentUserCode)
        End Sub

        Public Function LoadFromRepository(pKey As String, pForAllUsers As Boolean) As String
            Return ReadValue(pKey)
        End Function

        Public Sub SaveToRepository(pKey As String, pValue As String, pForAllUsers As Boolean)
            WriteValue(pKey, pValue)
        End Sub
    End Class

    ''' <summary>The layouts of parts (dashboards, sheets) by layout code: upload, get, reset to none.</summary>
    Public Class LayoutRepository
        Inherits KeyValueStore

        Public Sub New()
            MyBase.New("Layouts", "parts")
        End Sub

        Public Sub UploadLayout(pLayoutCode As String, pLayout As String)
            WriteValue(pLayoutCode, pLayout)
        End Sub

        ''' <summary>The stored layout; empty when the part has none yet.</summary>
        Public Function GetLayout(pLayoutCode As String) As String
            Return ReadValue(pLayoutCode)
        End Function

        Public Sub ResetLayout(pLayoutCode As String)
            DeleteItem(pLayoutCode)
        End Sub

        ''' <summary>Removes the stored layout (the part starts again from its default layout).</summary>
        Public Sub DeleteLayoutFile(pLayoutCode As String)
            DeleteItem(pLayoutCode)
        End Sub
    End Class

    ''' <summary>Column sets (which columns a grid shows, as GridExCol lists in XML) kept on the "server".</summary>
    Public Class ColumnSetRepository
        Inherits KeyValueStore

        Public Sub New()
            MyBase.New("ColumnSets", "grids")
        End Sub

        ''' <summary>Stores a column set: a List(Of GridExCol) serialized as base64 text.</summary>
        Public Sub UploadColumnSet(pCode As String, pColumns As List(Of GridExCol))
            WriteValue(pCode, pColumns.Base64Serializer())
        End Sub

        ''' <summary>The column set stored under the code (base64 text of a List(Of GridExCol)); empty when none.</summary>
        Public Function GetColumnSetFromServer(pCode As String) As String
            Return ReadValue(pCode)
        End Function
    End Class

End Namespace
