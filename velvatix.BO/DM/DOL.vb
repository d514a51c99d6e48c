' velvatix.BO DM: DOL, the link of a stored document to a reference (a journal, an order, ...).

Namespace BO.DM

    ''' <summary>A document link: data-store table DOL (Reference, TransType, DocId).</summary>
    Partial Public Class DOL

        Public Sub New()
        End Sub

        Private _isNew As Boolean
        Private _applied As Boolean

        ''' <summary>A new link to fill and save; pIsNew True (the only call) makes Save add it.</summary>
        Public Shared Function NewDOL(pIsNew As Boolean) As DOL
            Return New DOL With {._isNew = pIsNew}
        End Function

        Public Property DocId As Integer

        Public Property Reference As String = String.Empty

        Public Property TransType As String = String.Empty

        ''' <summary>Ends the edit: a link needs a reference and a stored document.</summary>
        Public Sub ApplyEdit()
            If String.IsNullOrWhiteSpace(Reference) Then Throw New InvalidOperationException("A document link needs a reference")
            If DocId <= 0 Then Throw New InvalidOperationException("A document link needs a stored document")
            _applied = True
        End Sub

        ''' <summary>Writes the link (once: the same document on the same reference is kept a single time).</summary>
        Public Function Save() As DOL
            If Not _applied Then ApplyEdit()
            Dim l = DOLs.GetDOLs()
            If _isNew AndAlso Not l.Any(Function(x) x.DocId = DocId AndAlso String.Equals(x.Reference, Reference, StringComparison.OrdinalIgnoreCase)) Then
                l.Add(Me)
                l.Save()
            End If
            _isNew = False
            Return Me
        End Function
    End Class

End Namespace
