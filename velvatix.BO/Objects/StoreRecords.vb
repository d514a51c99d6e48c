Namespace BO

    ''' <summary>The records of one data-store table as objects of T (see RecordList), for the infos read by code or key.</summary>
    Friend Class StoreRecords(Of T As New)
        Inherits RecordList(Of T)
        Private ReadOnly _tableName As String

        Public Sub New(pTableName As String)
            _tableName = pTableName
            Load()
        End Sub

        Protected Overrides ReadOnly Property TableName As String
            Get
                Return _tableName
            End Get
        End Property
    End Class

End Namespace
