' velvatix.BO EAM: WOList as its callers in velvatix.UI use it; members that no job reaches yet say what they are for.

Namespace BO.EAM

    Partial Public Class WOList
        Inherits List(Of Object)

        Public Sub New()
        End Sub

        Public Sub New(arg0 As Object, ParamArray args As Object())
            Throw New NotImplementedException("WOList: building a wolist from given values")
        End Sub

        Public Function PostRevision(ParamArray args As Object()) As Object
            Throw New NotImplementedException("WOList.PostRevision: post revision")
        End Function
    End Class

End Namespace
