' velvatix.BO Apps: APPSInfo, an application of the program as a home tile shows it (TileInfo.NewTileInfo).

Namespace BO.Apps

    Partial Public Class APPSInfo

        Public Sub New()
        End Sub

        ''' <summary>The application's code, also the name of its tile image.</summary>
        Public Property AppCode As String = String.Empty

        ''' <summary>Tile colours as HTML colours ("#1E90FF", "Red"); empty for none.</summary>
        Public Property BackColor As String = String.Empty

        ''' <summary>The tile group the application shows in.</summary>
        Public Property Category As String = String.Empty

        Public Property Code As String = String.Empty

        ''' <summary>The URL command the tile runs.</summary>
        Public Property Command As String = String.Empty

        Public Property CurrentVersion As String = String.Empty

        Public Property ForeColor As String = String.Empty

        ''' <summary>A TileItemSize name (Small, Medium, Wide, Large).</summary>
        Public Property TileSize As String = "Medium"

        Public Property Title As String = String.Empty
    End Class

End Namespace
