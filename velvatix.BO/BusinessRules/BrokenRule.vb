' velvatix.BO BusinessRules: BrokenRule as its callers in velvatix.UI use it; members that no job reaches yet say what they are for.

Namespace BO.BusinessRules

    Partial Public Class BrokenRule

        Public Sub New()
        End Sub

        Public Sub New(arg0 As Object, ParamArray args As Object())
            Throw New NotImplementedException("BrokenRule: building a broken rule from given values")
        End Sub

        Public Property GetMessage As Object

        Public Property Severity As Object
    End Class

End Namespace
