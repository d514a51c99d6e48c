Imports System.IO

Namespace BO

    ''' <summary>The business data store: each table is an XML file (with its schema) in the data folder.</summary>
    Public NotInheritable Class DataStore
        Private Shared ReadOnly _lock As New Object

        Private Sub New()
        End Sub

        Private Shared Function TableFile(pTableName As String) As String
            Return Path.Combine(StoreSettings.DataFolder, pTableName & ".xml")
        End Function

        ''' <summary>The stored table, or a new empty table of that name when none is stored yet.</summary>
        Public Shared Function Load(pTableName As String) As DataTable
            SyncLock _lock
                Dim _table As New DataTable(pTableName)
                Dim _file = TableFile(pTableName)
                If Not File.Exists(_file) Then Return _table
                Try
                    _table.ReadXml(_file)
                Catch ex As InvalidOperationException
                    ' A table written by hand (plain rows, no schema): its columns are inferred from the rows.
                    Dim _ds As New DataSet
                    _ds.ReadXml(_file)
                    If _ds.Tables.Contains(pTableName) Then _table = _ds.Tables(pTableName) : _ds.Tables.Remove(_table)
                End Try
                Return _table
            End SyncLock
        End Function

        Public Shared Sub Save(pTable As DataTable)
            SyncLock _lock
                Directory.CreateDirectory(StoreSettings.DataFolder)
                pTable.WriteXml(TableFile(pTable.TableName), XmlWriteMode.WriteSchema)
            End SyncLock
        End Sub

    End Class

End Namespace
