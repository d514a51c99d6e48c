' velvatix.BO PI: MIWrapper, the movements an import hands to the movement import part (MIUC) with where they came from.

Namespace BO.PI

    Partial Public Class MIWrapper

        Public Sub New()
        End Sub

        Public Property _MI As MI

        ''' <summary>Where the movements came from (1: a URL command's table).</summary>
        Public Property _Source As Integer
    End Class

End Namespace
