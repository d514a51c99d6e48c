' velvatix.BO LA: JLine, a line of a journal (an account's amount: debit positive, credit negative).

Namespace BO.LA

    Partial Public Class JLine

        Public Sub New()
        End Sub

        Public Property AccntCode As String
        Public Property Amount As Decimal
        Public Property Descriptn As String
    End Class

End Namespace
