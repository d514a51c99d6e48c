' velvatix.BO Gadget: DDBInfoList as its callers in velvatix.UI use it; members that no job reaches yet say what they are for.

Namespace BO.Gadget

    Partial Public Class DDBInfoList
        Inherits List(Of Object)

        Public Sub New()
        End Sub

        Public Sub New(arg0 As Object, ParamArray args As Object())
            Throw New NotImplementedException("DDBInfoList: building a ddbinfo list from given values")
        End Sub

        Public Shared Function ContainsCode(ParamArray args As Object()) As Object
            Throw New NotImplementedException("DDBInfoList.ContainsCode: contains code")
        End Function

        Public Shared Property GetActiveDDBInfoList As Object

        Public Shared Function GetDDB_ByLinkText(ParamArray args As Object()) As Object
            Throw New NotImplementedException("DDBInfoList.GetDDB_ByLinkText: get ddb by link text")
        End Function
    End Class

End Namespace
