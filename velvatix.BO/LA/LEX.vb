' velvatix.BO LA: LEX as its callers in velvatix.UI use it; members that no job reaches yet say what they are for.

Namespace BO.LA

    Partial Public Class LEX

        Public Sub New()
        End Sub

        Public Sub New(arg0 As Object, ParamArray args As Object())
            Throw New NotImplementedException("LEX: building a lex from given values")
        End Sub

        Public Property AttachedToJournal As Object

        Public Shared Property GetLEX As Object

        Public Property RenameFile As Object
    End Class

End Namespace
