' velvatix.BO core: CATMAPInfo, the header a field (column) shows.

Namespace BO

    ''' <summary>A category map entry: the field (column) name and the header it shows.</summary>
    Partial Public Class CATMAPInfo

        Public Sub New()
        End Sub

        Public Property FieldName As String = String.Empty

        Public Property FieldHeader As String = String.Empty
    End Class

End Namespace
