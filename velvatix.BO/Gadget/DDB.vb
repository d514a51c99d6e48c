' velvatix.BO Gadget: DDB as its callers in velvatix.UI use it; members that no job reaches yet say what they are for.

Namespace BO.Gadget

    Partial Public Class DDB

        Public Sub New()
        End Sub

        Public Sub New(arg0 As Object, ParamArray args As Object())
            Throw New NotImplementedException("DDB: building a ddb from given values")
        End Sub

        Public Shared Function BlankDDB(ParamArray args As Object()) As Object
            Throw New NotImplementedException("DDB.BlankDDB: blank ddb")
        End Function

        Public Function CloneDDB(ParamArray args As Object()) As Object
            Throw New NotImplementedException("DDB.CloneDDB: clone ddb")
        End Function

        Public Property DdbPage As String

        Public Function DecoratedDescription(ParamArray args As Object()) As Object
            Throw New NotImplementedException("DDB.DecoratedDescription: decorated description")
        End Function

        Public Property Description As String

        Public Function DoShare(ParamArray args As Object()) As Object
            Throw New NotImplementedException("DDB.DoShare: do share")
        End Function

        Public Function GetBackupLayoutCode(ParamArray args As Object()) As Object
            Throw New NotImplementedException("DDB.GetBackupLayoutCode: get backup layout code")
        End Function

        Public Shared Function GetDDB(ParamArray args As Object()) As Object
            Throw New NotImplementedException("DDB.GetDDB: get ddb")
        End Function

        Public Function GetDashboardVariables(ParamArray args As Object()) As Object
            Throw New NotImplementedException("DDB.GetDashboardVariables: get dashboard variables")
        End Function

        Public Property GetLayoutCode As String

        Public Property IsNew As Object

        Public Shared Function KeyDuplicatedV45(ParamArray args As Object()) As Object
            Throw New NotImplementedException("DDB.KeyDuplicatedV45: key duplicated v45")
        End Function

        Public Property L1 As String

        Public Shared Property NotAccessibleDDB As Object

        Public Property Owner As String

        Public Function RestoreParametersFromXML(ParamArray args As Object()) As Object
            Throw New NotImplementedException("DDB.RestoreParametersFromXML: restore parameters from xml")
        End Function

        Public Function Save(ParamArray args As Object()) As Object
            Throw New NotImplementedException("DDB.Save: save")
        End Function

        Public Property SaveToXml As Object

        Public Property Settings As Object

        Public Property Share As String

        Public Function UpdateVariables(ParamArray args As Object()) As Object
            Throw New NotImplementedException("DDB.UpdateVariables: update variables")
        End Function

        Public Property _DTB As Object

        Public Property _IsHiddenBySecuritySetting As Object

        Public Property _ddbLayout As String

        Public Property _dirtyVariables As New Dictionary(Of String, String)

        Public Property _gadgets As New Dictionary(Of String, ChildGadget)

        Public Property _parametersChanged As Object

        Public Property _readVersion As Object
    End Class

End Namespace
