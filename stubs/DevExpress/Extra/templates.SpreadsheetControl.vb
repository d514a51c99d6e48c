' Stand-in for DevExpress.XtraSpreadsheet.SpreadsheetControl (its size): a new control has a usable size, so a form's layout gives it room.
Namespace DevExpress.XtraSpreadsheet

    Partial Public Class SpreadsheetControl
        Protected Overrides ReadOnly Property DefaultSize As Size
            Get
                Return New Size(400, 300)
            End Get
        End Property
    End Class

End Namespace
