' velvatix.BO Gadget: GadgetInfoList as its callers in velvatix.UI use it; members that no job reaches yet say what they are for.

Namespace BO.Gadget

    Partial Public Class GadgetInfoList
        Inherits List(Of Object)

        Public Sub New()
        End Sub

        Public Sub New(arg0 As Object, ParamArray args As Object())
            Throw New NotImplementedException("GadgetInfoList: building a gadget info list from given values")
        End Sub

        Public Shared Function GetGadgetInfo(ParamArray args As Object()) As Object
            Throw New NotImplementedException("GadgetInfoList.GetGadgetInfo: get gadget info")
        End Function

        Public Shared Function InvalidateCache(ParamArray args As Object()) As Object
            Throw New NotImplementedException("GadgetInfoList.InvalidateCache: invalidate cache")
        End Function
    End Class

End Namespace
