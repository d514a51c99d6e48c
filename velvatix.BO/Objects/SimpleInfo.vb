' velvatix.BO core: SimpleInfo, an entry known by its code only (a workbook's name, a mapping group).

Namespace BO

    Partial Public Class SimpleInfo

        Public Sub New()
        End Sub

        Public Property Code As String
    End Class

End Namespace
