Namespace BO

    ''' <summary>A column header of a banded range: its name and the headers under it (none for a leaf column).</summary>
    Public Class ColumnHead
        Public Property Name As String = String.Empty
        Public ReadOnly Property Children As New List(Of ColumnHead)

        Public Sub New()
        End Sub

        Public Sub New(pName As String)
            Name = pName
        End Sub
    End Class

End Namespace
