' velvatix.BO SQLBuilder: QD as its callers in velvatix.UI use it; members that no job reaches yet say what they are for.

Namespace BO.SQLBuilder

    Partial Public Class QD

        Public Sub New()
        End Sub

        Public Sub New(arg0 As Object, ParamArray args As Object())
            Throw New NotImplementedException("QD: building a qd from given values")
        End Sub

        Public Function AddFilter(ParamArray args As Object()) As Object
            Throw New NotImplementedException("QD.AddFilter: add filter")
        End Function

        Public Function Clone(ParamArray args As Object()) As Object
            Throw New NotImplementedException("QD.Clone: clone")
        End Function

        Public Property DAG As Object

        Public Function DecorateFilters(ParamArray args As Object()) As Object
            Throw New NotImplementedException("QD.DecorateFilters: decorate filters")
        End Function

        Public Shared Function Exists(ParamArray args As Object()) As Object
            Throw New NotImplementedException("QD.Exists: exists")
        End Function

        Public Function Extract(ParamArray args As Object()) As Object
            Throw New NotImplementedException("QD.Extract: extract")
        End Function

        Public Property Filters As List(Of Object)

        Public Shared Function GetQD(ParamArray args As Object()) As Object
            Throw New NotImplementedException("QD.GetQD: get qd")
        End Function

        Public Property QdId As Object

        Public Function RemoveNoncriticalFilters(ParamArray args As Object()) As Object
            Throw New NotImplementedException("QD.RemoveNoncriticalFilters: remove noncritical filters")
        End Function

        Public Function ToXElement(ParamArray args As Object()) As Object
            Throw New NotImplementedException("QD.ToXElement: to xelement")
        End Function
    End Class

End Namespace
