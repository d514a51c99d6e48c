' velvatix.BO LA: JIWrapper, the journals an import hands to the journal import part (JIUC) with where they came from.

Namespace BO.LA

    Partial Public Class JIWrapper

        Public Sub New()
        End Sub

        Public Property _JI As JI

        ''' <summary>Where the journals came from (99: a URL command's table).</summary>
        Public Property _Source As Integer
    End Class

End Namespace
