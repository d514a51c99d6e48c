Imports DevExpress.XtraEditors

Namespace Apps

    ''' <summary>One frame of an animated tile: the texts and image it shows in turn with the tile's other frames.</summary>
    Public Class TileFrameInfo
        Inherits TileInfo

        Property TextAlignment As String = String.Empty

        ''' <summary>A frame from a data row, reading the mapped columns (Text, TextA1/A2/B1/B2, ImageId).</summary>
        Public Shared Function NewTileFrameInfo(row As DataRow, cols As Dictionary(Of String, Integer)) As TileFrameInfo
            Dim fra As New TileFrameInfo()
            With fra
                If cols.ContainsKey("Code") Then .Code = DNz(row(cols("Code")), String.Empty)
                If cols.ContainsKey("Text") Then .Text = DNz(row(cols("Text")), String.Empty)
                If cols.ContainsKey("ImageId") Then ._imageId = DNz(row(cols("ImageId")), String.Empty)
                If cols.ContainsKey("TextA1") Then .TextA1 = DNz(row(cols("TextA1")), String.Empty)
                If cols.ContainsKey("TextA2") Then .TextA2 = DNz(row(cols("TextA2")), String.Empty)
                If cols.ContainsKey("TextB1") Then .TextB1 = DNz(row(cols("TextB1")), String.Empty)
                If cols.ContainsKey("TextB2") Then .TextB2 = DNz(row(cols("TextB2")), String.Empty)
                If cols.ContainsKey("TextAlignment") Then .TextAlignment = DNz(row(cols("TextAlignment")), String.Empty)
            End With
            Return fra
        End Function
    End Class

End Namespace
