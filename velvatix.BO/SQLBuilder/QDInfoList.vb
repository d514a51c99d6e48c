' velvatix.BO SQLBuilder: QDInfoList as its callers in velvatix.UI use it; members that no job reaches yet say what they are for.

Namespace BO.SQLBuilder

    Partial Public Class QDInfoList
        Inherits List(Of Object)

        Public Sub New()
        End Sub

        Public Sub New(arg0 As Object, ParamArray args As Object())
            Throw New NotImplementedException("QDInfoList: building a qdinfo list from given values")
        End Sub

        Public Shared Function ContainsCode(ParamArray args As Object()) As Object
            Throw New NotImplementedException("QDInfoList.ContainsCode: contains code")
        End Function
    End Class

End Namespace
