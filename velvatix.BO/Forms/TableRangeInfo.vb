' velvatix.BO Forms: TableRangeInfo as its callers in velvatix.UI use it; members that no job reaches yet say what they are for.

Namespace BO.Forms

    Partial Public Class TableRangeInfo

        Public Sub New()
        End Sub

        Public Sub New(ParamArray args As Object())
            Throw New NotImplementedException("TableRangeInfo: building a table range info from given values")
        End Sub
    End Class

End Namespace
