' velvatix.BO PI: MLine, a line of a stock movement (an item's quantity: in positive, out negative).

Namespace BO.PI

    Partial Public Class MLine

        Public Sub New()
        End Sub

        Public Property ItemCode As String
        Public Property Qty As Decimal
        Public Property Location As String
    End Class

End Namespace
