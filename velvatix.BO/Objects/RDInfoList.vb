' velvatix.BO core: RDInfoList, the report definitions.

Namespace BO

    ''' <summary>The report definitions: data-store table RD (Code, OutputFormat).</summary>
    Partial Public Class RDInfoList
        Inherits RecordList(Of RDInfo)

        Public Sub New()
        End Sub

        Protected Overrides ReadOnly Property TableName As String
            Get
                Return "RD"
            End Get
        End Property

        ''' <summary>True when the template code has a report definition; pInfo then holds it.</summary>
        Public Shared Function ContainsCode(pTemplateCode As String, ByRef pInfo As RDInfo) As Boolean
            Dim l As New RDInfoList
            l.Load()
            pInfo = l.FirstOrDefault(Function(r) String.Equals(r.Code, pTemplateCode, StringComparison.OrdinalIgnoreCase))
            Return pInfo IsNot Nothing
        End Function
    End Class

End Namespace
