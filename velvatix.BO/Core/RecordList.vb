Imports System.ComponentModel
Imports System.Reflection

Namespace BO

    ''' <summary>A list a query sheet (UCSheet) shows and posts: its name, icon, isolated file, posting and unlocking.</summary>
    Public Interface IQueryWorkSheet
        ReadOnly Property myFullName As String
        ReadOnly Property IconName As String
        ReadOnly Property IsolatedFileName As String
        ''' <summary>Saves the changed records (all of them when pAll); returns how many were saved.</summary>
        Function PostRevision(pAll As Boolean) As Integer
        Sub UnlockAll()
    End Interface

    ''' <summary>
    ''' Records of one data-store table as objects of T: each column fills the public property of the same name.
    ''' PostRevision writes the list back to the table.
    ''' </summary>
    Public MustInherit Class RecordList(Of T As New)
        Inherits BindingList(Of T)
        Implements IQueryWorkSheet

        Protected MustOverride ReadOnly Property TableName As String

        Private Shared Function Props() As PropertyInfo()
            Return GetType(T).GetProperties(BindingFlags.Public Or BindingFlags.Instance).Where(Function(p) p.CanRead AndAlso p.CanWrite AndAlso p.GetIndexParameters().Length = 0).ToArray()
        End Function

        ''' <summary>Fills the list from the table.</summary>
        Protected Sub Load()
            Clear()
            Dim seed = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Seed", TableName & ".xml")
            If Not IO.File.Exists(IsolatedFileName) AndAlso IO.File.Exists(seed) Then
                ' A table the program ships with starts from its seed (plain XML rows).
                Dim ds As New DataSet
                ds.ReadXml(seed)
                If ds.Tables.Contains(TableName) Then DataStore.Save(ds.Tables(TableName))
            End If
            Dim table = DataStore.Load(TableName)
            Dim ps = Props()
            For Each row As DataRow In table.Rows
                Dim item As New T
                For Each p In ps
                    If Not table.Columns.Contains(p.Name) OrElse row(p.Name) Is DBNull.Value Then Continue For
                    Dim t = If(Nullable.GetUnderlyingType(p.PropertyType), p.PropertyType)
                    p.SetValue(item, If(t Is GetType(Object), row(p.Name), Convert.ChangeType(row(p.Name), t)), Nothing)
                Next
                Add(item)
            Next
        End Sub

        ''' <summary>Writes the list to the table (one row per record).</summary>
        Public Sub Save()
            Dim ps = Props()
            Dim table As New DataTable(TableName)
            For Each p In ps
                Dim t = If(Nullable.GetUnderlyingType(p.PropertyType), p.PropertyType)
                table.Columns.Add(p.Name, If(t.IsPrimitive OrElse t Is GetType(String) OrElse t Is GetType(Date) OrElse t Is GetType(Decimal), t, GetType(String)))
            Next
            For Each rec As T In Me
                table.Rows.Add(ps.Select(Function(p) If(p.GetValue(rec, Nothing), DBNull.Value)).ToArray())
            Next
            DataStore.Save(table)
        End Sub

        Public Overridable ReadOnly Property myFullName As String Implements IQueryWorkSheet.myFullName
            Get
                Return Me.GetType().FullName
            End Get
        End Property

        Public Overridable ReadOnly Property IconName As String Implements IQueryWorkSheet.IconName
            Get
                Return TableName
            End Get
        End Property

        Public ReadOnly Property IsolatedFileName As String Implements IQueryWorkSheet.IsolatedFileName
            Get
                Return IO.Path.Combine(StoreSettings.DataFolder, TableName & ".xml")
            End Get
        End Property

        Public Overridable Function PostRevision(pAll As Boolean) As Integer Implements IQueryWorkSheet.PostRevision
            Save()
            Return Count
        End Function

        ''' <summary>The records hold no locks in the data store; nothing to release.</summary>
        Public Sub UnlockAll() Implements IQueryWorkSheet.UnlockAll
        End Sub
    End Class

End Namespace

Namespace BO.HR

    ''' <summary>An employee: code, names, e-mail, nationality, and for the spreadsheet functions the user, superior and
    ''' work location.</summary>
    Public Class EMPInfo
        Implements IInfo
        Public Property EmplCode As String = String.Empty
        Public Property FirstName As String = String.Empty
        Public Property MidName As String = String.Empty
        Public Property LastName As String = String.Empty
        Public Property Email As String = String.Empty
        Public Property Nationality As String = String.Empty
        Public Property UserCode As String = String.Empty
        Public Property Superior As String = String.Empty
        Public Property WLO As String = String.Empty

        Public ReadOnly Property Code As String Implements IInfo.Code
            Get
                Return EmplCode
            End Get
        End Property

        Public ReadOnly Property Description As String Implements IInfo.Description
            Get
                Return String.Join(" ", {FirstName, MidName, LastName}.Where(Function(s) s <> ""))
            End Get
        End Property

        Public Overrides Function ToString() As String
            Return String.Format("[{0}] {1}", EmplCode, Description)
        End Function
    End Class

    ''' <summary>The employees (table "EMP").</summary>
    Public Class EMPInfoList
        Inherits RecordList(Of EMPInfo)

        Protected Overrides ReadOnly Property TableName As String
            Get
                Return "EMP"
            End Get
        End Property

        Public Shared Function GetEMPInfoList() As EMPInfoList
            Dim l As New EMPInfoList
            l.Load()
            Return l
        End Function
    End Class

End Namespace

Namespace BO.PS

    ''' <summary>A vocabulary item: the key and its translations in up to five languages (1 Vietnamese, 2 Russian, 3 English, as the Language part orders them).</summary>
    Public Class VOCA
        Public Property VocaItem As String = String.Empty
        Public Property Translation1 As String = String.Empty
        Public Property Translation2 As String = String.Empty
        Public Property Translation3 As String = String.Empty
        Public Property Translation4 As String = String.Empty
        Public Property Translation5 As String = String.Empty

        ''' <summary>Removes the vocabulary item from the store.</summary>
        Public Shared Sub DeleteVOCA(pVocaItem As String)
            Dim l = VOCAs.GetVOCAs()
            Dim it = l.FirstOrDefault(Function(v) v.VocaItem = pVocaItem)
            If it Is Nothing Then Return
            l.Remove(it)
            l.SaveVocabulary()
        End Sub
    End Class

    ''' <summary>The vocabulary (table "VOCA"), read once and kept until invalidated.</summary>
    Public Class VOCAs
        Inherits RecordList(Of VOCA)
        Private Shared _cache As VOCAs

        Protected Overrides ReadOnly Property TableName As String
            Get
                Return "VOCA"
            End Get
        End Property

        Public Shared ReadOnly Property EmptyVOCAs As VOCAs
            Get
                Return New VOCAs
            End Get
        End Property

        Public Shared Function GetVOCAs() As VOCAs
            If _cache Is Nothing Then
                _cache = New VOCAs
                Dim seeded = Not IO.File.Exists(_cache.IsolatedFileName)
                _cache.Load()
                ' A vocabulary just seeded gives the user's vocabulary files their first texts.
                If seeded AndAlso _cache.Count > 0 Then _cache.SaveVocabulary()
            End If
            Return _cache
        End Function

        Public Shared Sub InvalidateCache()
            _cache = Nothing
        End Sub

        ''' <summary>The languages of Translation1, Translation2... as the texts of the program use them.</summary>
        Public Shared ReadOnly Languages As String() = {"VI", "RU", "EN", "", ""}

        ''' <summary>Saves the list and writes the user's vocabulary of each language, so that SatResourceProxy.ResStr gives the new texts.</summary>
        Public Sub SaveVocabulary()
            Save()
            For i = 0 To 2
                Dim idx = i + 1
                Dim items = Me.Select(Function(v) New With {v.VocaItem, .Text = CStr(CallByName(v, "Translation" & idx, CallType.Get))}).Where(Function(x) Not String.IsNullOrEmpty(x.Text))
                Dim x2 As New XElement("vocabulary", items.Select(Function(x) New XElement("item", New XAttribute("key", x.VocaItem), x.Text)))
                x2.Save(SatResourceProxy.VocabularyFileName(Languages(i)))
            Next
            SatResourceProxy.InvalidateCache()
        End Sub

        ''' <summary>Posting the vocabulary's edits saves it as SaveVocabulary does.</summary>
        Public Overrides Function PostRevision(pAll As Boolean) As Integer
            SaveVocabulary()
            Return Count
        End Function

        ''' <summary>The vocabulary as XML (one element per item with its translations).</summary>
        Public ReadOnly Property ToXML As String
            Get
                Return New XElement("VOCAs", Me.Select(Function(v) New XElement("VOCA", New XAttribute("VocaItem", v.VocaItem),
                    New XAttribute("Translation1", v.Translation1), New XAttribute("Translation2", v.Translation2), New XAttribute("Translation3", v.Translation3),
                    New XAttribute("Translation4", v.Translation4), New XAttribute("Translation5", v.Translation5)))).ToString()
            End Get
        End Property

        ''' <summary>Adds or updates items from a vocabulary XML file or text (as ToXML writes) or from a table with the same columns.</summary>
        Public Shared Function ReadVocas(pSource As Object) As Integer
            Dim rows As New List(Of Dictionary(Of String, String))
            If TypeOf pSource Is DataTable Then
                Dim dt = CType(pSource, DataTable)
                For Each r As DataRow In dt.Rows
                    rows.Add(dt.Columns.Cast(Of DataColumn)().ToDictionary(Function(c) c.ColumnName, Function(c) Convert.ToString(r(c)), StringComparer.OrdinalIgnoreCase))
                Next
            Else
                Dim text = Convert.ToString(pSource)
                Dim x = If(IO.File.Exists(text), XElement.Load(text), XElement.Parse(text))
                For Each e In x.Elements("VOCA")
                    rows.Add(e.Attributes().ToDictionary(Function(a) a.Name.LocalName, Function(a) a.Value, StringComparer.OrdinalIgnoreCase))
                Next
            End If
            Dim l = GetVOCAs()
            For Each d In rows
                Dim key As String = Nothing
                If Not d.TryGetValue("VocaItem", key) OrElse String.IsNullOrEmpty(key) Then Continue For
                Dim it = l.FirstOrDefault(Function(v) v.VocaItem = key)
                If it Is Nothing Then
                    it = New VOCA With {.VocaItem = key}
                    l.Add(it)
                End If
                Dim s As String = Nothing
                If d.TryGetValue("Translation1", s) Then it.Translation1 = s
                If d.TryGetValue("Translation2", s) Then it.Translation2 = s
                If d.TryGetValue("Translation3", s) Then it.Translation3 = s
                If d.TryGetValue("Translation4", s) Then it.Translation4 = s
                If d.TryGetValue("Translation5", s) Then it.Translation5 = s
            Next
            l.SaveVocabulary()
            Return rows.Count
        End Function
    End Class

End Namespace
