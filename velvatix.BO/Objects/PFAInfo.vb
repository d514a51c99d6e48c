' velvatix.BO core: PFAInfo as its callers in velvatix.UI use it; members that no job reaches yet say what they are for.

Namespace BO

    Partial Public Class PFAInfo

        Public Sub New()
        End Sub

        Public Property ActionCode As Object

        Public Property Code As Object

        Public Property Confirmation As Object

        Public Function MarkingPFD(ParamArray args As Object()) As Object
            Throw New NotImplementedException("PFAInfo.MarkingPFD: marking pfd")
        End Function

        Public Property MyArgs As Object

        Public Property MyCommand As Object

        Public Property NeedConfirmation As Object

        Public Property PbfCode As Object
    End Class

End Namespace
