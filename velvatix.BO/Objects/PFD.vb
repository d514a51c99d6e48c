' velvatix.BO core: PFD as its callers in velvatix.UI use it; members that no job reaches yet say what they are for.

Namespace BO

    Partial Public Class PFD

        Public Sub New()
        End Sub

        Public Property Data As Object

        Public Property GetPbfInfo As Object

        Public Function GetXls(ParamArray args As Object()) As Object
            Throw New NotImplementedException("PFD.GetXls: get xls")
        End Function

        Public Property IsLocked As Object

        Public Property IsNew As Object

        Public Property PbfCode As Object

        Public Shared Function ReadMappingRanges2PFD(ParamArray args As Object()) As Object
            Throw New NotImplementedException("PFD.ReadMappingRanges2PFD: read mapping ranges2 pfd")
        End Function

        Public Property _dataFormat As Object
    End Class

End Namespace
