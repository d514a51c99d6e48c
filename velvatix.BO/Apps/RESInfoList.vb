' velvatix.BO Apps: RESInfoList as its callers in velvatix.UI use it; members that no job reaches yet say what they are for.

Namespace BO.Apps

    Partial Public Class RESInfoList
        Inherits List(Of Object)

        Public Sub New()
        End Sub

        Public Sub New(arg0 As Object, ParamArray args As Object())
            Throw New NotImplementedException("RESInfoList: building a resinfo list from given values")
        End Sub

        Public Shared Property GetRESInfoList As Object

        Public Shared Function InvalidateCache(ParamArray args As Object()) As Object
            Throw New NotImplementedException("RESInfoList.InvalidateCache: invalidate cache")
        End Function
    End Class

End Namespace
