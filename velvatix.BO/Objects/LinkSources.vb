' velvatix.BO core: LinkSources as its callers in velvatix.UI use it; members that no job reaches yet say what they are for.

Namespace BO

    Partial Public Class LinkSources

        Public Sub New()
        End Sub

        Public Sub New(arg0 As Object, ParamArray args As Object())
            Throw New NotImplementedException("LinkSources: building a link sources from given values")
        End Sub

        Public Shared Function BuilInfoListFromURL(ParamArray args As Object()) As Object
            Throw New NotImplementedException("LinkSources.BuilInfoListFromURL: buil info list from url")
        End Function

        Public Shared Function DetectInfoListBySourceCode(ParamArray args As Object()) As Object
            Throw New NotImplementedException("LinkSources.DetectInfoListBySourceCode: detect info list by source code")
        End Function

        Public Shared Function FilterInfoList(ParamArray args As Object()) As Object
            Throw New NotImplementedException("LinkSources.FilterInfoList: filter info list")
        End Function

        Public Shared Function GetSourceCodeByKey(ParamArray args As Object()) As Object
            Throw New NotImplementedException("LinkSources.GetSourceCodeByKey: get source code by key")
        End Function
    End Class

End Namespace
