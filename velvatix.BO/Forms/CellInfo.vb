' velvatix.BO Forms: CellInfo as its callers in velvatix.UI use it; members that no job reaches yet say what they are for.

Namespace BO.Forms

    Partial Public Class CellInfo

        Public Sub New()
        End Sub

        Public Sub New(ParamArray args As Object())
            Throw New NotImplementedException("CellInfo: building a cell info from given values")
        End Sub

        Public Property BackColor As Object

        Public Property ForeColor As Object

        Public Property GetCellErrorMessage As Object

        Public Property HavingNewConditionalFormat As Object

        Public Property IsReadonly As Object

        Public Property IsValid As Object
    End Class

End Namespace
