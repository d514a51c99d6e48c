' velvatix.BO core: PBFInfoList as its callers in velvatix.UI use it; members that no job reaches yet say what they are for.

Namespace BO

    Partial Public Class PBFInfoList
        Inherits List(Of Object)

        Public Sub New()
        End Sub

        Public Sub New(arg0 As Object, ParamArray args As Object())
            Throw New NotImplementedException("PBFInfoList: building a pbfinfo list from given values")
        End Sub

        Public Shared Function ContainsCode(ParamArray args As Object()) As Object
            Throw New NotImplementedException("PBFInfoList.ContainsCode: contains code")
        End Function

        Public Shared Function GetPBFInfo(ParamArray args As Object()) As Object
            Throw New NotImplementedException("PBFInfoList.GetPBFInfo: get pbfinfo")
        End Function

        Public Shared Function GetPBFInfo_ForBO(ParamArray args As Object()) As Object
            Throw New NotImplementedException("PBFInfoList.GetPBFInfo_ForBO: get pbfinfo for bo")
        End Function
    End Class

End Namespace
