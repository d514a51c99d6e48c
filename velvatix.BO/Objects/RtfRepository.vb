' velvatix.BO core: RtfRepository, where Word (RTF) reports are written.

Namespace BO

    Partial Public Class RtfRepository

        Public Sub New()
        End Sub

        ''' <summary>The Word report of a template: "&lt;template&gt;.rtf" in the user's report folder (a new report replaces it).</summary>
        Public Shared Function GetReportFileName(pTemplate As String) As String
            Return IO.Path.ChangeExtension(FlexcelRepository.GetReportFileName(pTemplate, False), ".rtf")
        End Function
    End Class

End Namespace
