' DocEntry describes a file or folder as a row in a path-based tree: RowId holds the full path and
' ParentRowId the containing folder's path, so rows link to their parents by path.
' Folder2DocEntries walks a directory recursively and turns each folder and file into an entry
' through the two private converters. File entries start with Status "Master", and SetToCarbon
' later moves them to "Carbon". Folder entries keep an empty Status and an empty SystemFileId.
Imports System.IO
Imports velvatix.Helper.spcExtensions


<Serializable()> Public Class DocEntry

    Public Property RowId As String
    Public Property ParentRowId As String
    Public Property DocRef As String

    Public Property DocumentName As String
    Public Property Preparer As String
    Public Property Reviewer As String

    Private _openNotes As Integer
    Private _closedNotes As Integer

    ''' <summary>
    ''' Number of the Open Notes for the Document.
    '''     NOT used YET.
    ''' </summary>
    Public ReadOnly Property OpenNotes As Integer
        Get
            Return _openNotes
        End Get
    End Property

    ''' <summary>
    ''' Number of the Closed Notes for the Document.
    '''     NOT used YET.
    ''' </summary>
    Public ReadOnly Property ClosedNotes As Integer
        Get
            Return _closedNotes
        End Get
    End Property

    Public Property AttentionFlag As String

    Private _docType As String

    ''' <summary>
    ''' "Docx","XLS","Folder", etc..
    ''' </summary>
    Public ReadOnly Property DocType As String
        Get
            Return _docType
        End Get
    End Property

    Public ReadOnly Property Status As String
        Get
            Return _status
        End Get
    End Property

    Public ReadOnly Property SystemFileId As String
        Get
            Return _systemFileId
        End Get
    End Property


#Region " ------- PUBLIC -------------------"

    ''' <summary>
    ''' Builds a standalone entry with a fresh GUID as SystemFileId and Status "Master". RowId and
    ''' ParentRowId stay unset, so it is not linked into a tree.
    ''' </summary>
    Public Shared Function NewDocEntry(ByVal DocType As String, DocName As String, DocRef As String) As DocEntry
        Return New DocEntry() With {._docType = DocType,
                                     .DocumentName = DocName,
                                     ._systemFileId = Guid.NewGuid.ToString,
                                     .DocRef = DocRef,
                                     ._status = "Master"}
    End Function

    ''' <summary>
    ''' theEntrylist is ByRef so that a Nothing list is replaced by a new one the caller receives.
    ''' Rows are added in this order: the folder itself, then each subfolder's subtree depth-first,
    ''' then this folder's matching files. A folder that does not exist adds nothing.
    ''' </summary>
    Public Shared Sub Folder2DocEntries(ByVal FolderName As String, ByRef theEntrylist As List(Of DocEntry),
                               ByVal searchPattern As String)
        If theEntrylist Is Nothing Then
            theEntrylist = New List(Of DocEntry)
        End If
        If DevExpress.Utils.Helpers.FileSystemHelper.IsDirExists(FolderName) Then
            Dim rootdirInfo As DirectoryInfo = _
               My.Computer.FileSystem.GetDirectoryInfo(FolderName)
            Dim rootEntry As DocEntry = DirectoryInfo2DocEntry(rootdirInfo)
            theEntrylist.Add(rootEntry)

            For Each DirFound As DirectoryInfo In rootdirInfo.GetDirectories()
                Folder2DocEntries(DirFound.FullName, theEntrylist, searchPattern)
            Next

            Dim searchPatternArray() As String = Nothing
            If Not String.IsNullOrEmpty(searchPattern) Then
                ' The filter compares extensions without the dot, ignoring case. For example,
                ' "docx;xls" becomes {"DOCX","XLS"}, so "a.Docx" (DocType "Docx") is kept and
                ' "a.pdf" is skipped. The filter applies only to files; subfolders are always
                ' added.
                searchPatternArray = searchPattern.ToUpper.Split(";"c, ","c, "|"c)
            End If
            For Each fi As FileInfo In rootdirInfo.GetFiles()
                Dim doc As DocEntry = FileInfo2DocEntry(fi)
                If searchPatternArray Is Nothing OrElse searchPatternArray.Count = 0 OrElse
                    (searchPatternArray.Contains(doc.DocType.ToUpper)) Then
                    theEntrylist.Add(doc)
                End If
            Next
        End If
    End Sub

#End Region ' ------- PUBLIC -------------------

#Region " ------- PRIVATE -------------------"

    Private Shared Function FileInfo2DocEntry(ByVal fi As FileInfo) As DocEntry
        Return New DocEntry() With {.DocumentName = fi.Name.ShortFileName,
                    .RowId = fi.FullName, .ParentRowId = fi.DirectoryName,
                       ._docType = fi.Extension.Replace(".", String.Empty),
                       ._systemFileId = String.Format("{0}{1}", System.Guid.NewGuid.ToString, fi.Extension),
                       ._status = "Master"}
    End Function

    Private Shared Function DirectoryInfo2DocEntry(ByVal di As DirectoryInfo) As DocEntry
        Return New DocEntry() With {.DocumentName = di.Name,
                   .RowId = di.FullName, .ParentRowId = If(di.Parent Is Nothing, Nothing, di.Parent.FullName),
                      ._docType = "Folder"}
    End Function

#End Region ' ------- PRIVATE -------------------

    Public Sub SetToCarbon()
        ' Only non-folder entries still in "Master" change, so repeated calls have no further
        ' effect.
        If Not _docType.MatchesRegExp("Folder", True) AndAlso _status = "Master" Then
            _status = "Carbon"
        End If
    End Sub

    ''' <summary>
    ''' Defaults to empty so that folder entries, which never set it, report an empty Status rather
    ''' than Nothing.
    ''' </summary>
    Private _status As String = String.Empty
    Private _systemFileId As String = String.Empty

End Class
