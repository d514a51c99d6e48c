' velvatix.BO Forms: ColumnURLCommand as its callers in velvatix.UI use it; members that no job reaches yet say what they are for.

Namespace BO.Forms

    Partial Public Class ColumnURLCommand

        Public Sub New()
        End Sub

        Public Property Confirmation As Object

        Public Property Header As Object

        Public Property Id As Object

        Public Property Image As Object

        ''' <summary>The user may run the command (its shortcut is the security key).</summary>
        Public Function IsPermited() As Boolean
            Return velvatix.UsrMan.Permission.isPermited(New velvatix.Helper.velvatixCmdArgs(Convert.ToString(UrlCommand)).ShortCut)
        End Function

        ''' <summary>The commands kept in an editor's settings (its "UrlCommands" element).</summary>
        Public Shared Function RestoreCommandsFromXML(pSettings As XElement) As List(Of ColumnURLCommand)
            Return pSettings.Descendants("UrlCommands").Descendants("ColumnCmd").Select(Function(x) RestoreFromXML(x)).ToList()
        End Function

        Public Shared Function RestoreFromXML(pXml As XElement) As ColumnURLCommand
            Dim a = Function(n As String) If(pXml.Attribute(n)?.Value, String.Empty)
            Return New ColumnURLCommand With {.Id = a("id"), .Header = a("header"), .UrlCommand = a("url"), .ToolTips = a("tooltips"),
                .Confirmation = a("confirmation"), .Width = If(a("width") = "", 0, CInt(a("width")))}
        End Function

        Public Shared Function SaveCommandsToXML(pCommands As IEnumerable(Of ColumnURLCommand)) As XElement
            Return New XElement("UrlCommands", If(pCommands, New List(Of ColumnURLCommand)).Select(Function(c) c.SaveToXml))
        End Function

        Public ReadOnly Property SaveToXml As XElement
            Get
                Return New XElement("ColumnCmd", New XAttribute("id", If(Id, "")), New XAttribute("header", If(Header, "")), New XAttribute("url", If(UrlCommand, "")),
                    New XAttribute("tooltips", If(ToolTips, "")), New XAttribute("confirmation", If(Confirmation, "")), New XAttribute("width", If(Width, 0)))
            End Get
        End Property

        Public Property ToolTips As Object

        Public Property UrlCommand As Object

        Public Property Width As Object
    End Class

End Namespace
