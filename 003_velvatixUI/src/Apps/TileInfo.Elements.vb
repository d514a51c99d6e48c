Imports DevExpress.XtraEditors

Namespace Apps

    Partial Public Class TileInfo
        ''' <summary>Where a tile's image sits for its size: centred on small tiles, left on wide and large ones.</summary>
        Private Shared Function GetTileItemContentAlignment(size As TileItemSize) As TileItemContentAlignment
            Select Case size
                Case TileItemSize.Wide, TileItemSize.Large
                    Return TileItemContentAlignment.MiddleLeft
                Case Else
                    Return TileItemContentAlignment.MiddleCenter
            End Select
        End Function

        ''' <summary>A text element of a tile at an alignment (or location), in the given font size.</summary>
        Private Shared Function CreateTileItemElement(text As String, alignment As TileItemContentAlignment, location As Point, fontSize As Single) As TileItemElement
            Dim e As New TileItemElement With {.Text = If(text, String.Empty), .TextAlignment = alignment, .TextLocation = location}
            e.Appearance.Normal.Font = New Font("Segoe UI", fontSize)
            Return e
        End Function
    End Class

End Namespace
