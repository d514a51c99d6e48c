' velvatix.BO Forms: TableRangeInfo as its callers in velvatix.UI use it; members that no job reaches yet say what they are for.

Namespace BO.Forms

    ''' <summary>
    ''' A table of a form: a named range ("t_", "grid_", "tree_") whose first row holds the column names and whose next
    ''' rows hold the data (row handle 0 is the row under the headers). The first data row is the sample row: its
    ''' formulas and formats are copied into added rows.
    ''' </summary>
    Partial Public Class TableRangeInfo

        Public Sub New()
        End Sub

        Public Property Columns As New List(Of ColumnInfo)

        Public Function GetColumnInfoDic() As Dictionary(Of String, ColumnInfo)
            Dim _dic As New Dictionary(Of String, ColumnInfo)(StringComparer.OrdinalIgnoreCase)
            For Each _c In Columns
                If Not String.IsNullOrEmpty(_c.ColumnName) AndAlso Not _dic.ContainsKey(_c.ColumnName) Then _dic(_c.ColumnName) = _c
            Next
            Return _dic
        End Function

        ''' <summary>The sheet row of a row handle.</summary>
        Public Function GetExcelRowIndex(pRowHandle As Integer) As Integer
            Return HeaderRow + 1 + pRowHandle
        End Function

        ''' <summary>The sheet row added rows copy (the first data row), -1 when the range has no row under its headers.</summary>
        Public Function GetExcelSampleRowIndex() As Integer
            If BottomRow <= HeaderRow Then Return -1
            Return HeaderRow + 1
        End Function

        ''' <summary>The sheet rows of the headers and of the range's last row.</summary>
        Public Property HeaderRow As Integer
        Public Property BottomRow As Integer

        Public Property Name As String

        Public Property SheetIdx As Integer

        ''' <summary>The rows (a DataTable with one column per header).</summary>
        Public Property _data As Object

        Public Property _nameRange As String

        Public Overrides Function ToString() As String
            Return If(_nameRange, Name)
        End Function
    End Class

End Namespace
