' velvatix.BO core: RDInfo, how a report template is output.

Namespace BO

    ''' <summary>A report definition: the template code and its output format (P: Pdf, X: Excel, W: Word, else the screen).</summary>
    Partial Public Class RDInfo

        Public Sub New()
        End Sub

        Public Property Code As String = String.Empty

        Public Property OutputFormat As String = String.Empty
    End Class

End Namespace
