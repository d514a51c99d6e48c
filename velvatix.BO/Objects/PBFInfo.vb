' velvatix.BO core: PBFInfo as its callers in velvatix.UI use it; members that no job reaches yet say what they are for.

Namespace BO

    Partial Public Class PBFInfo

        Public Sub New()
        End Sub

        Public Sub New(arg0 As Object, ParamArray args As Object())
            Throw New NotImplementedException("PBFInfo: building a pbfinfo from given values")
        End Sub

        Public Property Code As Object

        Public Property Descriptn As Object

        Public Property FormRange As Object

        Public Property GetSampleObject As Object

        Public Property ObjectClassID As Object

        Public Property PbfCode As Object

        Public Property PermissionId As Object

        Public Property ReportTemplate As Object

        Public Property ValidationRange As Object
    End Class

End Namespace
