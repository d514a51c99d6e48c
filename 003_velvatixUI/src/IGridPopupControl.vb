' Declares a read-write width, height and layout string that an implementing popup control must
' expose.
Imports Csla
Imports DevExpress.XtraGrid

Public Interface IGridPopupControl
    Property Width As Integer
    Property Height As Integer
    Property Layout As String

End Interface
