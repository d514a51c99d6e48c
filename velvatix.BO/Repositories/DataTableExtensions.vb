Imports System.Runtime.CompilerServices

Namespace BO

    Public Module DataTableExtensions
        ''' <summary>The table's columns: name (ignoring case) to ordinal.</summary>
        <Extension()>
        Public Function MyColumns(pTable As DataTable) As Dictionary(Of String, Integer)
            Dim _dic As New Dictionary(Of String, Integer)(StringComparer.OrdinalIgnoreCase)
            If pTable Is Nothing Then Return _dic
            For Each _c As DataColumn In pTable.Columns
                _dic(_c.ColumnName) = _c.Ordinal
            Next
            Return _dic
        End Function
    End Module

End Namespace
