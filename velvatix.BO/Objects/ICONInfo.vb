' velvatix.BO core: ICONInfo, the icon a cell value shows.

Namespace BO

    ''' <summary>An icon of a column: the column, the cell value and the image name (ResourceProxy) it shows.</summary>
    Partial Public Class ICONInfo

        Public Sub New()
        End Sub

        Public Property ColumnName As String = String.Empty

        Public Property Value As String = String.Empty

        Public Property IconName As String = String.Empty
    End Class

End Namespace
