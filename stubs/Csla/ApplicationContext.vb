' Stand-in for Csla's ApplicationContext: the per-thread LocalContext dictionary.
Imports System.Collections.Specialized

Namespace Csla

    Public NotInheritable Class ApplicationContext
        <ThreadStatic()> Private Shared _localContext As HybridDictionary

        Private Sub New()
        End Sub

        Public Shared ReadOnly Property LocalContext As HybridDictionary
            Get
                If _localContext Is Nothing Then _localContext = New HybridDictionary()
                Return _localContext
            End Get
        End Property
    End Class

End Namespace
