' velvatix.BO Forms: ColumnInfo as its callers in velvatix.UI use it; members that no job reaches yet say what they are for.

Namespace BO.Forms

    Partial Public Class ColumnInfo

        Public Sub New()
        End Sub

        Public Property ColumnName As Object

        Public Property Editable As Object

        Public Property ExcelColIdx As Object

        Public Property SampleCellInfo As Object
    End Class

End Namespace
