' velvatix.BO Gadget: ContextMenuURLCommand as its callers in velvatix.UI use it; members that no job reaches yet say what they are for.

Namespace BO.Gadget

    Partial Public Class ContextMenuURLCommand

        Public Sub New()
        End Sub

        Public Sub New(arg0 As Object, ParamArray args As Object())
            Throw New NotImplementedException("ContextMenuURLCommand: building a context menu urlcommand from given values")
        End Sub

        Public Property BeginGroup As Object

        Public Property Caption As Object

        Public Property Image As Object

        Public Property IsMultiTarget As Object

        Public Shared Function RestoreCommandsFromXML(ParamArray args As Object()) As Object
            Throw New NotImplementedException("ContextMenuURLCommand.RestoreCommandsFromXML: restore commands from xml")
        End Function

        Public Shared Function SaveCommandsToXML(ParamArray args As Object()) As Object
            Throw New NotImplementedException("ContextMenuURLCommand.SaveCommandsToXML: save commands to xml")
        End Function

        Public Property UrlCommand As Object
    End Class

End Namespace
