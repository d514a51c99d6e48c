' velvatix.BO core: PFD as its callers in velvatix.UI use it; members that no job reaches yet say what they are for.
Imports FlexCel.XlsAdapter

Namespace BO

    ''' <summary>
    ''' A form's data (table "PFD"): one filled-in copy of a template form (PbfCode). Data keeps the workbook (base64 of
    ''' its xlsx, _dataFormat the form's format), Fields the values of its single-cell names (read at saving), IsLocked
    ''' a form that an action posted (its formulas are burnt to values), Status the last action run on it.
    ''' </summary>
    Partial Public Class PFD

        Public Sub New()
        End Sub

        Public Property Id As Integer

        Public Property Data As String = String.Empty

        Public Property Descriptn As String = String.Empty

        Public Property Status As String = String.Empty

        ''' <summary>The values of the form's single-cell names when it was saved.</summary>
        Public Property Fields As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)

        Public ReadOnly Property GetPbfInfo As PBFInfo
            Get
                Return PBFInfoList.GetPBFInfo(PbfCode)
            End Get
        End Property

        ''' <summary>The workbook of the form data: the saved one, else (a new one) the form's template.</summary>
        Public Function GetXls() As XlsFile
            Dim _xls As New XlsFile(True)
            If Not String.IsNullOrEmpty(Data) Then
                Using _ms As New IO.MemoryStream(Convert.FromBase64String(Data))
                    _xls.Open(_ms)
                End Using
            Else
                Dim _info = GetPbfInfo
                If _info Is Nothing Then ExceptionThower.BusinessRuleStop("Form {0} is not defined", PbfCode)
                _xls.Open(CStr(FlexcelRepository.CreateTemplateIfNotExists(_info.ReportTemplate)))
            End If
            Return _xls
        End Function

        Public Property IsLocked As Boolean

        Public Property IsNew As Boolean = True

        Public Property PbfCode As String = String.Empty

        Public Property CreatedBy As String = String.Empty

        ''' <summary>
        ''' Takes the values of the form's single-cell names into the form data (Fields; "Descriptn" or "Description" also
        ''' describes it). False when the form data names no form.
        ''' </summary>
        Public Shared Function ReadMappingRanges2PFD(pPFD As PFD, pValues As Dictionary(Of String, String)) As Boolean
            If pPFD Is Nothing OrElse String.IsNullOrEmpty(pPFD.PbfCode) Then Return False
            pPFD.Fields = New Dictionary(Of String, String)(If(pValues, New Dictionary(Of String, String)), StringComparer.OrdinalIgnoreCase)
            Dim _d As String = Nothing
            If pPFD.Fields.TryGetValue("Descriptn", _d) OrElse pPFD.Fields.TryGetValue("Description", _d) Then pPFD.Descriptn = _d
            Return True
        End Function

        Public Property _dataFormat As String = String.Empty

#Region " Store "
        Private Shared Function LoadTable() As DataTable
            Dim _t = DataStore.Load("PFD")
            For Each _c In {"Id", "PbfCode", "Descriptn", "Data", "DataFormat", "Fields", "IsLocked", "Status", "CreatedBy", "CreatedOn", "UpdatedOn"}
                If Not _t.Columns.Contains(_c) Then _t.Columns.Add(_c, If(_c = "Id", GetType(Integer), GetType(String)))
            Next
            Return _t
        End Function

        ''' <summary>A new form data of the form.</summary>
        Public Shared Function NewPFD(pPbfCode As String) As PFD
            Return New PFD With {.PbfCode = pPbfCode, .IsNew = True, .CreatedBy = Helper.Context.velvatixContext.CurrentUserCode}
        End Function

        ''' <summary>The stored form data, or Nothing.</summary>
        Public Shared Function GetPFD(pId As Integer) As PFD
            Dim _r = LoadTable().Rows.Cast(Of DataRow)().FirstOrDefault(Function(r) Convert.ToInt32(r("Id")) = pId)
            If _r Is Nothing Then Return Nothing
            Dim _s = Function(n As String) Convert.ToString(_r(n))
            Return New PFD With {.Id = pId, .PbfCode = _s("PbfCode"), .Descriptn = _s("Descriptn"), .Data = _s("Data"), ._dataFormat = _s("DataFormat"),
                .Fields = _s("Fields").SplitToParaDic(False), .IsLocked = _s("IsLocked") = "Y", .Status = _s("Status"), .CreatedBy = _s("CreatedBy"), .IsNew = False}
        End Function

        ''' <summary>The stored form data of a form, newest first.</summary>
        Public Shared Function GetPFDList(pPbfCode As String) As List(Of PFD)
            Return LoadTable().Rows.Cast(Of DataRow)().Where(Function(r) String.Equals(Convert.ToString(r("PbfCode")), pPbfCode, StringComparison.OrdinalIgnoreCase)).
                Select(Function(r) GetPFD(Convert.ToInt32(r("Id")))).OrderByDescending(Function(p) p.Id).ToList()
        End Function

        ''' <summary>Writes the form data (a new one gets the next Id) and returns it as stored.</summary>
        Public Function Save() As PFD
            Dim _t = LoadTable()
            Dim _r As DataRow = Nothing
            If Not IsNew Then _r = _t.Rows.Cast(Of DataRow)().FirstOrDefault(Function(r) Convert.ToInt32(r("Id")) = Id)
            If _r Is Nothing Then
                Id = If(_t.Rows.Count = 0, 1, _t.Rows.Cast(Of DataRow)().Max(Function(r) Convert.ToInt32(r("Id"))) + 1)
                _r = _t.NewRow()
                _r("Id") = Id
                _r("CreatedBy") = CreatedBy
                _r("CreatedOn") = Now.ToString("s")
                _t.Rows.Add(_r)
            End If
            _r("PbfCode") = PbfCode
            _r("Descriptn") = Descriptn
            _r("Data") = Data
            _r("DataFormat") = _dataFormat
            _r("Fields") = Fields.ToParametersString()
            _r("IsLocked") = If(IsLocked, "Y", "N")
            _r("Status") = Status
            _r("UpdatedOn") = Now.ToString("s")
            DataStore.Save(_t)
            IsNew = False
            Return Me
        End Function
#End Region
    End Class

End Namespace
