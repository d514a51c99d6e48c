' velvatix.BO core: TransactionTypes as its callers in velvatix.UI use it; members that no job reaches yet say what they are for.

Namespace BO

    Public Enum TransactionTypes
        [Create] = 0
        [Delete] = 1
        [Update] = 2
        [View] = 3
    End Enum

End Namespace
