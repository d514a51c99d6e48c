' velvatix.BO core: ICONInfoList, the cell icons of the columns.

Namespace BO

    ''' <summary>The cell icons: data-store table ICON (ColumnName, Value, IconName).</summary>
    Partial Public Class ICONInfoList
        Inherits RecordList(Of ICONInfo)

        Public Sub New()
        End Sub

        Protected Overrides ReadOnly Property TableName As String
            Get
                Return "ICON"
            End Get
        End Property

        ''' <summary>The icons of the column.</summary>
        Public Shared Function GetICONs_ByColumnName(pColumnName As String) As List(Of ICONInfo)
            Dim l As New ICONInfoList
            l.Load()
            Return l.Where(Function(i) String.Equals(i.ColumnName, pColumnName, StringComparison.OrdinalIgnoreCase)).ToList()
        End Function
    End Class

End Namespace
