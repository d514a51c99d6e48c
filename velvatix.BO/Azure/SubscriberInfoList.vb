Imports Microsoft.WindowsAzure.Storage.Table

Namespace BO.Azure.Users

    ''' <summary>A subscriber: an entity of the table "Subscribers", its RowKey the subscriber's mail address.</summary>
    Public Class SubscriberInfo
        Public Property SubscriberId As String
        Public Property Properties As IDictionary(Of String, String)
    End Class

    Public Class SubscriberInfoList
        Inherits List(Of SubscriberInfo)

        Friend Const TableName As String = "Subscribers"

        ''' <summary>The subscribers whose properties equal every lookup value (e.g. RegCompany = SPC).</summary>
        Public Shared Function GetSubscriberInfoList(pLookups As IDictionary(Of String, String)) As SubscriberInfoList
            ' Uses the same storage account as the blob containers, and creates the table when it
            ' is missing so a query on a new store finds no entities.
            Dim _table = AzureAccount.Account().CreateCloudTableClient().GetTableReference(TableName)
            _table.CreateIfNotExists()
            Dim _filter As String = String.Empty
            For Each _lookup In pLookups
                Dim _condition = TableQuery.GenerateFilterCondition(_lookup.Key, QueryComparisons.Equal, _lookup.Value)
                ' Each lookup becomes an equality condition, and the conditions are joined with
                ' and. For example, RegCompany=SPC and Country=NL gives (RegCompany eq 'SPC') and
                ' (Country eq 'NL').
                _filter = If(_filter.Length = 0, _condition, TableQuery.CombineFilters(_filter, TableOperators.And, _condition))
            Next
            Dim _list As New SubscriberInfoList
            For Each _entity In _table.ExecuteQuery(New TableQuery(Of DynamicTableEntity)().Where(_filter))
                ' The entity's RowKey becomes SubscriberId, and each property value is turned into
                ' text by Convert.ToString.
                _list.Add(New SubscriberInfo With {.SubscriberId = _entity.RowKey,
                    .Properties = _entity.Properties.ToDictionary(Function(p) p.Key, Function(p) Convert.ToString(p.Value.PropertyAsObject))})
            Next
            Return _list
        End Function
    End Class

End Namespace
