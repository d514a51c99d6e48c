' velvatix.BO Forms: CellDataType as its callers in velvatix.UI use it; members that no job reaches yet say what they are for.

Namespace BO.Forms

    Public Enum CellDataType
        [Date] = 0
        [Float] = 1
        [Money] = 2
        [Number] = 3
        [Period] = 4
        [Text] = 5
        [Time] = 6
    End Enum

End Namespace
