' Contract for a row-based control that reports its row count, selected indices and per-row
' name-value dictionaries, reloads one row from an XlsFile, deletes rows, and holds its select,
' delete and insert-update commands.
Imports velvatix.BO.Forms

Public Interface ITabularControl
    Function RowCount() As Integer
    Sub ReloadRowFromXls(pXls As FlexCel.XlsAdapter.XlsFile, RowId As Integer)
    Function GetSelectedIndices() As List(Of Integer)
    Function GetRowDictionaryAtIndex(pRowHandle As Integer) As Dictionary(Of String, String)
    Sub DeleteRow(pRowHandle As Integer)
    ReadOnly Property IsValid As Boolean 'ready to activate

    Property SelectCommand As URLCommand
    Property DeleteCommand As URLCommand
    Property InsertUpdateCommand As URLCommand
End Interface
