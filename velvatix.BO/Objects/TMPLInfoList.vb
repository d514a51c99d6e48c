' velvatix.BO core: TMPLInfoList as its callers in velvatix.UI use it; members that no job reaches yet say what they are for.

Namespace BO

    Partial Public Class TMPLInfoList
        Inherits List(Of Object)

        Public Sub New()
        End Sub

        Public Shared Property GetTMPLInfoList As List(Of Object)
    End Class

End Namespace
