' velvatix.BO core: FlexcelRepository, where report templates and the reports made from them are kept.

Imports System.IO
Imports FlexCel.XlsAdapter

Namespace BO

    ''' <summary>
    ''' Report templates are shared by all users: "&lt;code&gt;.xlsx" in the folder "templates" of the data store. The reports
    ''' made from them go to the user's "Reports" folder (beside the layouts), named after the template, with a time
    ''' stamp when each output needs a file of its own.
    ''' </summary>
    Partial Public Class FlexcelRepository

        Public Sub New()
        End Sub

        Private Shared Function SafeName(pName As String) As String
            Return String.Join("_", If(pName, String.Empty).Split(Path.GetInvalidFileNameChars()))
        End Function

        Public Shared Function GetTemplateFolder() As String
            Dim f = Path.Combine(StoreSettings.DataFolder, "templates")
            Directory.CreateDirectory(f)
            Return f
        End Function

        Public Shared Function GetReportFolder() As String
            Dim f = Path.Combine(Helper.FileRepository.UserDataFolder, "Reports")
            Directory.CreateDirectory(f)
            Return f
        End Function

        ''' <summary>The template file of a template code (a code that is already a file name is kept as it is).</summary>
        Public Shared Function GetTemplateName(pTemplate As String) As String
            If Path.IsPathRooted(If(pTemplate, String.Empty)) Then Return pTemplate
            Dim name = SafeName(pTemplate)
            If String.IsNullOrEmpty(Path.GetExtension(name)) Then name &= ".xlsx"
            Return Path.Combine(GetTemplateFolder(), name)
        End Function

        ''' <summary>
        ''' The template file of the code, made first when there is none: a sheet whose first row is the template's table
        ''' (the query definition of that code: its column names over a row of &lt;#Query.Column&gt; tags in the range
        ''' __Query__, and the range Query over both) or, without such a query, an empty sheet.
        ''' </summary>
        Public Shared Function CreateTemplateIfNotExists(pTemplate As String) As String
            Dim fn = GetTemplateName(pTemplate)
            If File.Exists(fn) Then Return fn
            Dim xls As New XlsFile(True)
            Dim q = SQLBuilder.QD.GetQD(Path.GetFileNameWithoutExtension(fn))
            If q IsNot Nothing Then
                Dim t = q.Extract("", "")
                For c = 0 To t.Columns.Count - 1
                    xls.SetCellValue(1, c + 1, t.Columns(c).ColumnName)
                    xls.SetCellValue(2, c + 1, String.Format("<#{0}.{1}>", q.QdId, t.Columns(c).ColumnName))
                Next
                Dim w = Math.Max(1, t.Columns.Count)
                xls.SetNamedRange(New FlexCel.Core.TXlsNamedRange("__" & q.QdId & "__", 1, 2, 1, 2, w))
                xls.SetNamedRange(New FlexCel.Core.TXlsNamedRange(q.QdId, 1, 1, 1, 2, w))
            End If
            xls.Save(fn)
            Return fn
        End Function

        ''' <summary>The report file of a template (xlsx; pdf when pPdf), always the same name, so a new report replaces it.</summary>
        Public Shared Function GetReportFileName(pTemplate As String, pPdf As Boolean) As String
            Return Path.Combine(GetReportFolder(), SafeName(Path.GetFileNameWithoutExtension(pTemplate)) & If(pPdf, ".pdf", ".xlsx"))
        End Function

        ''' <summary>A report file of its own for each output: the template's name and the time (xlsx; pdf when pPdf).</summary>
        Public Shared Function GetReportFileNameWithTimeStamp(pTemplate As String, pPdf As Boolean) As String
            Return Path.Combine(GetReportFolder(), String.Format("{0}_{1:yyyyMMddHHmmssfff}{2}", SafeName(Path.GetFileNameWithoutExtension(pTemplate)), Date.Now, If(pPdf, ".pdf", ".xlsx")))
        End Function

        ''' <summary>A web page of its own for each showing of a report range (the Excel gadget's view).</summary>
        Public Shared Function GetReportHtmFileNameWithTimeStamp(pName As String) As String
            Return Path.Combine(GetReportFolder(), String.Format("{0}_{1:yyyyMMddHHmmssfff}.htm", SafeName(pName), Date.Now))
        End Function
    End Class

End Namespace
