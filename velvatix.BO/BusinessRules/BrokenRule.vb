' velvatix.BO BusinessRules: BrokenRule as its callers in velvatix.UI use it; members that no job reaches yet say what they are for.

Namespace BO.BusinessRules

    Partial Public Class BrokenRule

        Public Sub New()
        End Sub

        Public Sub New(arg0 As Object, ParamArray args As Object())
            Throw New NotImplementedException("BrokenRule: building a broken rule from given values")
        End Sub

        ''' <summary>The rule's message (the template forms' validation range gives it).</summary>
        Public Property GetMessage As String = String.Empty

        Public Property Severity As Csla.Validation.RuleSeverity = Csla.Validation.RuleSeverity.Error
    End Class

End Namespace
