' Stand-in for FlexCel.Core: the file formats, cell ranges, formulas, names and modes that XlsFile uses.
Namespace FlexCel.Core

    Public Enum TFileFormats
        Automatic
        Xls
        Xlsx
        Xlsm
        Text
        Pxl
    End Enum

    Public Enum TFlxInsertMode
        ShiftRangeDown
        ShiftRangeRight
        ShiftRowDown
        ShiftColRight
        NoneDown
    End Enum

    Public Enum TRangeCopyMode
        All
        Formulas
        None
    End Enum

    Public Enum TSheetCalcMode
        Automatic
        Manual
    End Enum

    ''' <summary>A formula (Text starts with "="), with its last computed Result.</summary>
    Public Class TFormula
        Public Property Text As String
        Public Property Result As Object
        Public Sub New(pText As String, Optional pResult As Object = Nothing)
            Text = If(pText Is Nothing OrElse pText.StartsWith("="), pText, "=" & pText)
            Result = pResult
        End Sub
        Public Overrides Function ToString() As String
            Return Text
        End Function
    End Class

    ''' <summary>A block of cells, 1-based and inclusive.</summary>
    Public Class TXlsCellRange
        Public Property Top As Integer
        Public Property Left As Integer
        Public Property Bottom As Integer
        Public Property Right As Integer
        Public Sub New(pTop As Integer, pLeft As Integer, pBottom As Integer, pRight As Integer)
            Top = pTop : Left = pLeft : Bottom = pBottom : Right = pRight
        End Sub
        Public ReadOnly Property RowCount As Integer
            Get
                Return Bottom - Top + 1
            End Get
        End Property
        Public ReadOnly Property ColCount As Integer
            Get
                Return Right - Left + 1
            End Get
        End Property
    End Class

    ''' <summary>A defined name: its cells (1-based) on SheetIndex; NameSheetIndex 0 for a workbook-wide name.</summary>
    Public Class TXlsNamedRange
        Inherits TXlsCellRange
        Public Property Name As String
        Public Property SheetIndex As Integer
        Public Property NameSheetIndex As Integer
        Public Property RangeFormula As String
        Public Sub New(pName As String, pSheetIndex As Integer, pTop As Integer, pLeft As Integer, pBottom As Integer, pRight As Integer)
            MyBase.New(pTop, pLeft, pBottom, pRight)
            Name = pName : SheetIndex = pSheetIndex
        End Sub
    End Class

End Namespace
