' velvatix.BO Forms: ColumnURLCommand as its callers in velvatix.UI use it; members that no job reaches yet say what they are for.

Namespace BO.Forms

    Partial Public Class ColumnURLCommand

        Public Sub New()
        End Sub

        Public Sub New(ParamArray args As Object())
            Throw New NotImplementedException("ColumnURLCommand: building a column urlcommand from given values")
        End Sub
    End Class

End Namespace
