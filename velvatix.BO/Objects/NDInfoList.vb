' velvatix.BO core: NDInfoList, the analysis code definitions.

Namespace BO

    ''' <summary>The analysis code definitions: data-store table ND (Code, Category, Description).</summary>
    Partial Public Class NDInfoList
        Inherits RecordList(Of NDInfo)

        Public Sub New()
        End Sub

        Protected Overrides ReadOnly Property TableName As String
            Get
                Return "ND"
            End Get
        End Property

        ''' <summary>The definition of the code; a code not defined gives one with an empty category (not in use).</summary>
        Public Shared Function GetNDInfo(pCode As String) As NDInfo
            Dim l As New NDInfoList
            l.Load()
            Return If(l.FirstOrDefault(Function(n) String.Equals(n.Code, pCode, StringComparison.OrdinalIgnoreCase)), New NDInfo With {.Code = pCode})
        End Function
    End Class

End Namespace
