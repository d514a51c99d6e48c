Namespace BO

    ''' <summary>
    ''' A form definition (table "PBF"): code, description, the business object class it edits, the permission that
    ''' guards it, its report template, its validation and form ranges (workbook forms) and the data format it keeps.
    ''' </summary>
    Public Class PBFInfo
        Public Property PbfCode As String = String.Empty
        Public Property Descriptn As String = String.Empty
        Public Property ObjectClassID As String = String.Empty
        Public Property PermissionId As String = String.Empty
        Public Property ReportTemplate As String = String.Empty
        Public Property ValidationRange As String = String.Empty
        Public Property FormRange As String = String.Empty
        Public _formFormat As String = String.Empty

        Public ReadOnly Property Code As String
            Get
                Return PbfCode
            End Get
        End Property

        ''' <summary>An empty object of the edited class (its fields make the form).</summary>
        Public Function GetSampleObject() As Object
            Return BOFactory.CreateSampleObj(ObjectClassID)
        End Function

        Public Overrides Function ToString() As String
            Return String.Format("[{0}] {1}", PbfCode, Descriptn)
        End Function
    End Class

    ''' <summary>The form definitions of the data store.</summary>
    Public NotInheritable Class PBFInfoList
        Private Sub New()
        End Sub

        Public Shared Function GetPBFInfoList() As List(Of PBFInfo)
            Dim t = DataStore.Load("PBF")
            Dim col = Function(r As DataRow, n As String) If(t.Columns.Contains(n), Convert.ToString(r(n)), String.Empty)
            Return t.Rows.Cast(Of DataRow)().Select(Function(r) New PBFInfo With {.PbfCode = col(r, "PbfCode"), .Descriptn = col(r, "Descriptn"),
                .ObjectClassID = col(r, "ObjectClassID"), .PermissionId = col(r, "PermissionId"), .ReportTemplate = col(r, "ReportTemplate"),
                .ValidationRange = col(r, "ValidationRange"), .FormRange = col(r, "FormRange"), ._formFormat = col(r, "FormFormat")}).ToList()
        End Function

        Public Shared Function GetPBFInfo(pCode As String) As PBFInfo
            Return GetPBFInfoList().FirstOrDefault(Function(p) String.Equals(p.PbfCode, pCode, StringComparison.OrdinalIgnoreCase))
        End Function

        Public Shared Function ContainsCode(pCode As String, ByRef pInfo As PBFInfo) As Boolean
            pInfo = GetPBFInfo(pCode)
            Return pInfo IsNot Nothing
        End Function

        ''' <summary>
        ''' The form that edits the class named by a business-object shortcut ("velvatix.bo.la.na"): the stored one for
        ''' that class, else a generated one (code and permission from the class name).
        ''' </summary>
        Public Shared Function GetPBFInfo_ForBO(pShortCut As String) As PBFInfo
            Dim found = GetPBFInfoList().FirstOrDefault(Function(p) String.Equals(p.ObjectClassID, pShortCut, StringComparison.OrdinalIgnoreCase))
            If found IsNot Nothing Then Return found
            Dim t = BOFactory.FindType(pShortCut)
            Dim cls = If(t Is Nothing, pShortCut, t.FullName)
            Return New PBFInfo With {.PbfCode = cls.Substring(cls.LastIndexOf("."c) + 1), .ObjectClassID = cls, .PermissionId = cls, .Descriptn = cls.Substring(cls.LastIndexOf("."c) + 1)}
        End Function
    End Class

End Namespace
