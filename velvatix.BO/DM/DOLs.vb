' velvatix.BO DM: DOLs, the document links.

Namespace BO.DM

    ''' <summary>The document links (table "DOL").</summary>
    Partial Public Class DOLs
        Inherits RecordList(Of DOL)

        Public Sub New()
        End Sub

        Protected Overrides ReadOnly Property TableName As String
            Get
                Return "DOL"
            End Get
        End Property

        Public Shared Function GetDOLs() As DOLs
            Dim l As New DOLs
            l.Load()
            Return l
        End Function

        ''' <summary>How many documents are linked to the reference (0 for an empty reference).</summary>
        Public Shared Function GetNumberOfDOLs_ByReference(pReference As String) As Integer
            If String.IsNullOrEmpty(pReference) Then Return 0
            Return GetDOLs().Where(Function(x) String.Equals(x.Reference, pReference, StringComparison.OrdinalIgnoreCase)).Count()
        End Function
    End Class

End Namespace
