' velvatix.BO Gadget: ContextMenuURLCommand, a gadget's drill-down menu item (caption, command, image) kept in its settings.

Namespace BO.Gadget

    ''' <summary>One item of a gadget's drill-down menu: a caption and the URL command it runs ([Field] placeholders).</summary>
    <Serializable()>
    Partial Public Class ContextMenuURLCommand

        Public Sub New()
        End Sub

        Public Property BeginGroup As Boolean
        Public Property Caption As String = String.Empty
        Public Property Image As Image
        ''' <summary>Runs once per selected row instead of once for the focused one.</summary>
        Public Property IsMultiTarget As Boolean
        Public Property UrlCommand As String = String.Empty

        Public Shared Function SaveCommandsToXML(pCommands As IEnumerable(Of ContextMenuURLCommand)) As XElement
            Return New XElement("DrillDownCommands", If(pCommands, {}).Select(Function(c) New XElement("Command",
                New XAttribute("Caption", If(c.Caption, "")), New XAttribute("UrlCommand", If(c.UrlCommand, "")),
                New XAttribute("BeginGroup", c.BeginGroup), New XAttribute("IsMultiTarget", c.IsMultiTarget))))
        End Function

        Public Shared Function RestoreCommandsFromXML(pXml As XElement) As List(Of ContextMenuURLCommand)
            If pXml Is Nothing Then Return New List(Of ContextMenuURLCommand)
            Return pXml.Elements("Command").Select(Function(x) New ContextMenuURLCommand With {.Caption = CStr(x.@Caption), .UrlCommand = CStr(x.@UrlCommand),
                .BeginGroup = CStr(x.@BeginGroup) = "true", .IsMultiTarget = CStr(x.@IsMultiTarget) = "true"}).ToList()
        End Function
    End Class

End Namespace
