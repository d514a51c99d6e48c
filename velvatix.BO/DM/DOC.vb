' velvatix.BO DM: DOC, a document submitted to the document storage (the "documents" folder of the data folder).
Imports System.IO

Namespace BO.DM

    ''' <summary>A stored document: data-store table DOC (DocId, FileName, StoredFile, SubmittedBy, SubmittedAt); the file's
    ''' copy lies in the "documents" folder of the data folder.</summary>
    Partial Public Class DOC

        Public Sub New()
        End Sub

        Public Property DocId As Integer
        Public Property FileName As String = String.Empty
        Public Property StoredFile As String = String.Empty
        Public Property SubmittedBy As String = String.Empty
        Public Property SubmittedAt As String = String.Empty

        Public Shared ReadOnly Property StorageFolder As String
            Get
                Return Path.Combine(StoreSettings.DataFolder, "documents")
            End Get
        End Property

        ''' <summary>Copies the file into the storage and records it; returns its document id. With pOverwrite a document of the
        ''' same file name is replaced (same id), else a new one is added; with pClearSource the file is removed afterwards.</summary>
        Public Shared Function SubmitFile(pFileName As String, pOverwrite As Boolean, pClearSource As Boolean) As Integer
            If Not File.Exists(pFileName) Then Throw New FileNotFoundException("No file to submit", pFileName)
            Dim docs As New StoreRecords(Of DOC)("DOC")
            Dim name = Path.GetFileName(pFileName)
            Dim d = If(pOverwrite, docs.FirstOrDefault(Function(x) String.Equals(x.FileName, name, StringComparison.OrdinalIgnoreCase)), Nothing)
            If d Is Nothing Then
                d = New DOC With {.DocId = If(docs.Count = 0, 1, docs.Max(Function(x) x.DocId) + 1), .FileName = name}
                d.StoredFile = String.Format("{0}_{1}", d.DocId, name)
                docs.Add(d)
            End If
            d.SubmittedBy = Helper.Context.velvatixContext.CurrentUserCode
            d.SubmittedAt = Date.Now.ToString("s")
            Directory.CreateDirectory(StorageFolder)
            File.Copy(pFileName, Path.Combine(StorageFolder, d.StoredFile), True)
            docs.Save()
            If pClearSource Then File.Delete(pFileName)
            Return d.DocId
        End Function

        ''' <summary>The arguments of a "docupload" command that are not the reference.</summary>
        Private Shared ReadOnly _otherKeys As String() = {"transtype", "overwrite", "clearsource", "action", "window", "dialog", "be", "entity", "refresh", "show", "confirmation", "confirm", "pfconfirmation", "ack", "acknowledgement"}

        ''' <summary>
        ''' Submits the files and links each to the reference of the arguments ("reference", else the first other argument) with
        ''' their "transtype"; "overwrite"/"clearsource" (Y/N) override the DMD settings. Returns a line per submitted file.
        ''' </summary>
        Public Shared Function SubmitFile(pArgs As Dictionary(Of String, String), pFileNames As String()) As List(Of String)
            Dim args As New Dictionary(Of String, String)(If(pArgs, New Dictionary(Of String, String)), StringComparer.OrdinalIgnoreCase)
            Dim ref As String = Nothing
            If Not args.TryGetValue("reference", ref) Then ref = args.Where(Function(kv) Not _otherKeys.Contains(kv.Key, StringComparer.OrdinalIgnoreCase)).Select(Function(kv) kv.Value).FirstOrDefault()
            If String.IsNullOrWhiteSpace(ref) Then Throw New ArgumentException("Please provide Document Reference for uploading documents")
            Dim settings = DMD.GetDMDInfo
            Dim yes = Function(k As String, d As Boolean) If(args.ContainsKey(k), args(k).Trim().ToUpper().StartsWith("Y") OrElse args(k).Trim() = "1", d)
            Dim res As New List(Of String)
            For Each f In If(pFileNames, New String() {})
                Dim id = SubmitFile(f, yes("overwrite", settings.Overwrite), yes("clearsource", settings.ClearSource))
                Dim link = DOL.NewDOL(True)
                link.Reference = ref
                link.TransType = If(args.GetValueByKey("transtype", ""), "")
                link.DocId = id
                link.ApplyEdit()
                link.Save()
                res.Add(String.Format("{0} ({1})", Path.GetFileName(f), id))
            Next
            Return res
        End Function
    End Class

End Namespace
