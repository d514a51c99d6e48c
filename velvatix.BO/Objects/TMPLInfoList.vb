' velvatix.BO core: TMPLInfoList, the report templates there are.

Namespace BO

    ''' <summary>A report template: its code (the template file's name without extension, see FlexcelRepository).</summary>
    Public Class TMPLInfo
        Public Property TemplateCode As String = String.Empty
    End Class

    Partial Public Class TMPLInfoList
        Inherits List(Of TMPLInfo)

        Public Sub New()
        End Sub

        ''' <summary>The templates of the template folder (xlsx and rtf), one entry per file.</summary>
        Public Shared Function GetTMPLInfoList() As TMPLInfoList
            Dim res As New TMPLInfoList
            For Each f In IO.Directory.GetFiles(FlexcelRepository.GetTemplateFolder()).Where(Function(x) {".xlsx", ".xls", ".xlsm", ".rtf"}.Contains(IO.Path.GetExtension(x).ToLowerInvariant())).OrderBy(Function(x) x)
                res.Add(New TMPLInfo With {.TemplateCode = IO.Path.GetFileNameWithoutExtension(f)})
            Next
            Return res
        End Function
    End Class

End Namespace
