' velvatix.BO SQLBuilder: QDFactory, the queries a user saved.

Namespace BO.SQLBuilder

    Partial Public Class QDFactory

        Public Sub New()
        End Sub

        ''' <summary>
        ''' The query saved under the key (UCSheet keeps a user's query compressed in the RFMSC repository as QD.ToXElement);
        ''' without one, the query definition of that id; Nothing when there is neither.
        ''' </summary>
        Public Shared Function Load_Query(pKey As String) As QD
            Dim r As New RFMSCRepository
            If r.DataExists(pKey) Then
                Dim s = r.LoadFromRepository(pKey, False)
                If Helper.Compressor.IsCompressedString(s) Then s = Helper.Compressor.Decompress(s)
                Return QD.FromXElement(XElement.Parse(s))
            End If
            Return QD.GetQD(pKey)
        End Function
    End Class

End Namespace
