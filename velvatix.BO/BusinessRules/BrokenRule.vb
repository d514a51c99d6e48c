' velvatix.BO BusinessRules: BrokenRule as its callers in velvatix.UI use it; a rule a form's validation found broken.

Namespace BO.BusinessRules

    Partial Public Class BrokenRule

        Public Sub New()
        End Sub

        ''' <summary>The rule's message (the template forms' validation range gives it).</summary>
        Public Property GetMessage As String = String.Empty

        Public Property Severity As Csla.Validation.RuleSeverity = Csla.Validation.RuleSeverity.Error
    End Class

End Namespace
