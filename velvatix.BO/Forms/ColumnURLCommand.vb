' velvatix.BO Forms: ColumnURLCommand as its callers in velvatix.UI use it; members that no job reaches yet say what they are for.

Namespace BO.Forms

    Partial Public Class ColumnURLCommand

        Public Sub New()
        End Sub

        Public Sub New(arg0 As Object, ParamArray args As Object())
            Throw New NotImplementedException("ColumnURLCommand: building a column urlcommand from given values")
        End Sub

        Public Property Confirmation As Object

        Public Property Header As Object

        Public Property Id As Object

        Public Property Image As Object

        Public Function IsPermited(ParamArray args As Object()) As Object
            Throw New NotImplementedException("ColumnURLCommand.IsPermited: is permited")
        End Function

        Public Shared Function RestoreCommandsFromXML(ParamArray args As Object()) As Object
            Throw New NotImplementedException("ColumnURLCommand.RestoreCommandsFromXML: restore commands from xml")
        End Function

        Public Shared Function RestoreFromXML(ParamArray args As Object()) As Object
            Throw New NotImplementedException("ColumnURLCommand.RestoreFromXML: restore from xml")
        End Function

        Public Shared Function SaveCommandsToXML(ParamArray args As Object()) As Object
            Throw New NotImplementedException("ColumnURLCommand.SaveCommandsToXML: save commands to xml")
        End Function

        Public Property SaveToXml As Object

        Public Property ToolTips As Object

        Public Property UrlCommand As Object

        Public Property Width As Object
    End Class

End Namespace
