' velvatix.BO core: CATMAPInfoList, the column headers by field name.

Namespace BO

    ''' <summary>The category map: data-store table CATMAP (FieldName, FieldHeader), the caption of a grid column by its field.</summary>
    Partial Public Class CATMAPInfoList
        Inherits RecordList(Of CATMAPInfo)

        Public Sub New()
        End Sub

        Protected Overrides ReadOnly Property TableName As String
            Get
                Return "CATMAP"
            End Get
        End Property

        ''' <summary>True when the field has a header; pInfo then holds the entry.</summary>
        Public Shared Function ContainsCode(pFieldName As String, ByRef pInfo As CATMAPInfo) As Boolean
            Dim l As New CATMAPInfoList
            l.Load()
            pInfo = l.FirstOrDefault(Function(c) String.Equals(c.FieldName, pFieldName, StringComparison.OrdinalIgnoreCase) AndAlso Not String.IsNullOrEmpty(c.FieldHeader))
            Return pInfo IsNot Nothing
        End Function
    End Class

End Namespace
