' velvatix.BO HR: EMPInfoList as its callers in velvatix.UI use it; members that no job reaches yet say what they are for.

Namespace BO.HR

    Partial Public Class EMPInfoList
        Inherits List(Of Object)

        Public Sub New()
        End Sub

        Public Sub New(arg0 As Object, ParamArray args As Object())
            Throw New NotImplementedException("EMPInfoList: building a empinfo list from given values")
        End Sub

        Public Shared Function GetEMPInfoList(ParamArray args As Object()) As Object
            Throw New NotImplementedException("EMPInfoList.GetEMPInfoList: get empinfo list")
        End Function
    End Class

End Namespace
