' velvatix.BO core: CMDInfoList as its callers in velvatix.UI use it; members that no job reaches yet say what they are for.

Namespace BO

    Partial Public Class CMDInfoList
        Inherits List(Of CMDInfo)

        Public Sub New()
        End Sub

        Public Sub New(arg0 As Object, ParamArray args As Object())
            Throw New NotImplementedException("CMDInfoList: building a cmdinfo list from given values")
        End Sub

        Public Shared Function ContainsCode(ParamArray args As Object()) As Object
            Throw New NotImplementedException("CMDInfoList.ContainsCode: contains code")
        End Function

        Public Shared Function GetCMDInfoByID(ParamArray args As Object()) As Object
            Throw New NotImplementedException("CMDInfoList.GetCMDInfoByID: get cmdinfo by id")
        End Function

        Public Shared Function GetCMDInfoListByObjType(ParamArray args As Object()) As CMDInfoList
            Throw New NotImplementedException("CMDInfoList.GetCMDInfoListByObjType: get cmdinfo list by obj type")
        End Function

        Public Shared Function GetSubCMDInfos(ParamArray args As Object()) As CMDInfoList
            Throw New NotImplementedException("CMDInfoList.GetSubCMDInfos: get sub cmdinfos")
        End Function
    End Class

End Namespace
