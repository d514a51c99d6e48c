' velvatix.BO Forms: ColumnInfo as its callers in velvatix.UI use it; members that no job reaches yet say what they are for.

Namespace BO.Forms

    ''' <summary>A column of a table range: its name (header), its sheet column and the sample cell new rows copy.</summary>
    Partial Public Class ColumnInfo

        Public Sub New()
        End Sub

        Public Property ColumnName As String = String.Empty

        ''' <summary>Editable unless its sample cell is locked or the column lies outside the form's editable areas.</summary>
        Public ReadOnly Property Editable As Boolean
            Get
                Return _editableV45 AndAlso (SampleCellInfo Is Nothing OrElse Not SampleCellInfo.Format.Locked)
            End Get
        End Property

        Public _editableV45 As Boolean = True

        Public Property ExcelColIdx As Integer

        Public Property SampleCellInfo As CellInfo
    End Class

End Namespace
