' velvatix.BO Apps: ADATInfo, one stored application-data entry (a pinned part or a tile of the home screen).

Imports System.Text.RegularExpressions

Namespace BO.Apps

    ''' <summary>One row of data-store table "ADAT": a pinned part (DataType "PIN_...") or a system tile kept under
    ''' its tile Id; its command (a URL command), data access group and tile data (an XML element whose attributes
    ''' or child elements are named fields: TileGroup, TextA1, TextB1, ForeColor, BackgroundColor, TileSize...).</summary>
    Partial Public Class ADATInfo

        Public Sub New()
        End Sub

        Public Property LineNo As Integer

        ''' <summary>The entry's code: its line number as text (tiles keep it as their Code).</summary>
        Public ReadOnly Property Code As String
            Get
                Return LineNo.ToString
            End Get
        End Property

        Public Property DataType As String = String.Empty

        ''' <summary>Empty for everyone, else the "BE_User" the entry belongs to.</summary>
        Public Property VersionNo As String = String.Empty

        Public Property Command As String = String.Empty

        Public Property DAG As String = String.Empty

        Public Property Data As String = String.Empty

        ''' <summary>An entry standing for a system tile ("SYS:...", "Module:...", "Settings:..."), kept under that Id.</summary>
        Public ReadOnly Property IsSystemTile As Boolean
            Get
                Return Regex.IsMatch(DataType, "^(SYS|Module|Settings):", RegexOptions.IgnoreCase)
            End Get
        End Property

        Public Function DataAccessGroup() As String
            Return DAG
        End Function

        ''' <summary>The entry's command as arguments (an empty command gives empty arguments).</summary>
        Public Function GetArgs() As Helper.velvatixCmdArgs
            If String.IsNullOrEmpty(Command) Then Return New Helper.velvatixCmdArgs(String.Empty)
            Return Helper.velvatixCmdArgs.NewArgsFromURLLink(Command)
        End Function

        ''' <summary>The named field of the tile data (an attribute, else a child element, at any depth); empty when
        ''' there is none.</summary>
        Public Function GetDataByName(pName As String) As String
            If String.IsNullOrEmpty(Data) Then Return String.Empty
            Dim _x As XElement = XElement.Parse(Data)
            For Each _e In _x.DescendantsAndSelf()
                If _e.Attribute(pName) IsNot Nothing Then Return _e.Attribute(pName).Value
                If _e.Element(pName) IsNot Nothing Then Return _e.Element(pName).Value
            Next
            Return String.Empty
        End Function

        Friend Shared Function FromRow(pRow As DataRow) As ADATInfo
            Return New ADATInfo With {.LineNo = CInt(pRow("LineNo")), .DataType = Convert.ToString(pRow("DataType")),
                .VersionNo = Convert.ToString(pRow("VersionNo")), .Command = Convert.ToString(pRow("Command")),
                .DAG = Convert.ToString(pRow("DAG")), .Data = Convert.ToString(pRow("Data"))}
        End Function
    End Class

End Namespace
