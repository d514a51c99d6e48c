' velvatix.BO core: NDInfo, an analysis code definition (T1, T2, ...).

Namespace BO

    ''' <summary>An analysis code (T1, NC1, ...): its category (empty when the code is not in use) and description.</summary>
    Partial Public Class NDInfo

        Public Sub New()
        End Sub

        Public Property Code As String = String.Empty

        Public Property Category As String = String.Empty

        Public Property Description As String = String.Empty
    End Class

End Namespace
