' velvatix.BO HR: ADHList as its callers in velvatix.UI use it; members that no job reaches yet say what they are for.

Namespace BO.HR

    Partial Public Class ADHList
        Inherits List(Of Object)

        Public Sub New()
        End Sub

        Public Sub New(arg0 As Object, ParamArray args As Object())
            Throw New NotImplementedException("ADHList: building a adhlist from given values")
        End Sub

        Public Shared Function PostRevision(ParamArray args As Object()) As Object
            Throw New NotImplementedException("ADHList.PostRevision: post revision")
        End Function
    End Class

End Namespace
