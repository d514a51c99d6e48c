' Stand-in for FlexCel.XlsAdapter.XlsFile: an Excel workbook in memory, read and written as xlsx through ClosedXML.
' Sheets, rows and columns are 1-based as in FlexCel.
Imports System.IO
Imports ClosedXML.Excel
Imports FlexCel.Core

Namespace FlexCel.XlsAdapter

    Partial Public Class XlsFile
        Private _xl As XLWorkbook
        Private _active As Integer = 1

        Public Property AllowOverwritingFiles As Boolean
        Public Property ActiveFileName As String = String.Empty
        Public Property FileFormatWhenOpened As TFileFormats = TFileFormats.Xlsx
        Public Property OptionsRecalcMode As TSheetCalcMode = TSheetCalcMode.Automatic

        Public Sub New(Optional pAllowOverwritingFiles As Boolean = False)
            AllowOverwritingFiles = pAllowOverwritingFiles
            ' Here the object starts with a one-sheet workbook, whereas FlexCel's XlsFile
            ' constructor opens no workbook, so NewFile or Open must be called there before any
            ' cell is used.
            NewFile(1)
        End Sub

        Public Sub New(pFileName As String, Optional pAllowOverwritingFiles As Boolean = False)
            AllowOverwritingFiles = pAllowOverwritingFiles
            Open(pFileName)
        End Sub

        ''' <summary>The ClosedXML workbook behind this file.</summary>
        Public ReadOnly Property XLWorkbook As XLWorkbook
            Get
                Return _xl
            End Get
        End Property

        Public Sub NewFile(Optional pSheetCount As Integer = 1)
            _xl = New XLWorkbook()
            For _i = 1 To Math.Max(1, pSheetCount)
                _xl.AddWorksheet("Sheet" & _i)
            Next
            _active = 1
            ActiveFileName = String.Empty
        End Sub

        Public Sub Open(pFileName As String)
            Using _fs = File.OpenRead(pFileName)
                Open(_fs)
            End Using
            ActiveFileName = pFileName
            Select Case Path.GetExtension(pFileName).ToLowerInvariant()
                Case ".xls" : FileFormatWhenOpened = TFileFormats.Xls
                Case ".xlsm" : FileFormatWhenOpened = TFileFormats.Xlsm
                Case Else : FileFormatWhenOpened = TFileFormats.Xlsx
            End Select
        End Sub

        Public Sub Open(pStream As Stream)
            ' ClosedXML reads the source stream again when saving: keep a copy of its own
            Dim _copy As New MemoryStream
            pStream.CopyTo(_copy)
            _copy.Position = 0
            _xl = New XLWorkbook(_copy)
            If _xl.Worksheets.Count = 0 Then _xl.AddWorksheet("Sheet1")
            _active = 1
            FileFormatWhenOpened = TFileFormats.Xlsx
        End Sub

        Public Sub Save(pFileName As String)
            If File.Exists(pFileName) AndAlso Not AllowOverwritingFiles Then Throw New IOException("File already exists: " & pFileName)
            ' Whatever the extension, the bytes written are xlsx; FlexCel's Save(fileName) picks
            ' the file format from the name's extension.
            Using _fs = File.Create(pFileName)
                Save(_fs)
            End Using
            ActiveFileName = pFileName
        End Sub

        ''' <summary>ClosedXML reads its parts again from the stream it last saved to, so it saves to a stream of its
        ''' own that stays open, copied to the target.</summary>
        Public Sub Save(pStream As Stream)
            Dim _own As New MemoryStream
            _xl.SaveAs(_own)
            _own.Position = 0
            _own.CopyTo(pStream)
        End Sub

#Region "Sheets"
        Public ReadOnly Property SheetCount As Integer
            Get
                Return _xl.Worksheets.Count
            End Get
        End Property

        Public Property ActiveSheet As Integer
            Get
                Return _active
            End Get
            Set(value As Integer)
                If value < 1 OrElse value > SheetCount Then Throw New ArgumentOutOfRangeException(NameOf(ActiveSheet))
                _active = value
            End Set
        End Property

        Public Function GetSheetName(pSheet As Integer) As String
            Return Sheet(pSheet).Name
        End Function

        Public Sub AddSheet()
            _xl.AddWorksheet("Sheet" & (SheetCount + 1))
        End Sub

        Private Function Sheet(pSheet As Integer) As IXLWorksheet
            Return _xl.Worksheet(pSheet)
        End Function

        ''' <summary>Last used row of the active sheet (0 when empty).</summary>
        Public ReadOnly Property RowCount As Integer
            Get
                Return GetRowCount(_active)
            End Get
        End Property

        Public ReadOnly Property ColCount As Integer
            Get
                Return GetColCount(_active)
            End Get
        End Property

        Public Function GetRowCount(pSheet As Integer) As Integer
            Dim _r = Sheet(pSheet).LastRowUsed()
            Return If(_r Is Nothing, 0, _r.RowNumber())
        End Function

        Public Function GetColCount(pSheet As Integer) As Integer
            Dim _c = Sheet(pSheet).LastColumnUsed()
            Return If(_c Is Nothing, 0, _c.ColumnNumber())
        End Function
#End Region

#Region "Cells"
        ''' <summary>The value of a cell: Nothing when empty, a TFormula (with Result) for a formula, else the value.</summary>
        Public Function GetCellValue(pRow As Integer, pCol As Integer) As Object
            Return GetCellValue(_active, pRow, pCol)
        End Function

        Public Function GetCellValue(pSheet As Integer, pRow As Integer, pCol As Integer) As Object
            Dim _cell = Sheet(pSheet).Cell(pRow, pCol)
            If _cell.HasFormula Then Return New TFormula("=" & _cell.FormulaA1, CellResult(_cell))
            If _cell.IsEmpty() Then Return Nothing
            Return _cell.Value
        End Function

        Private Shared Function CellResult(pCell As IXLCell) As Object
            Try
                Return pCell.Value
            Catch ex As Exception
                Return If(pCell.CachedValue, "#NAME?")
            End Try
        End Function

        ''' <summary>Sets a value, or a formula when given a TFormula.</summary>
        Public Sub SetCellValue(pRow As Integer, pCol As Integer, pValue As Object)
            SetCellValue(_active, pRow, pCol, pValue)
        End Sub

        Public Sub SetCellValue(pSheet As Integer, pRow As Integer, pCol As Integer, pValue As Object)
            Dim _cell = Sheet(pSheet).Cell(pRow, pCol)
            If TypeOf pValue Is TFormula Then
                _cell.FormulaA1 = CType(pValue, TFormula).Text.TrimStart("="c)
            Else
                _cell.Value = pValue
            End If
        End Sub

        ''' <summary>
        ''' pForced is ignored and every formula is recalculated on each call; in FlexCel, False
        ''' recalculates only when changes need it.
        ''' </summary>
        Public Sub Recalc(Optional pForced As Boolean = True)
            Try
                _xl.RecalculateAllFormulas()
            Catch ex As Exception
                Trace.WriteLine("Recalc: " & ex.Message)
            End Try
        End Sub
#End Region

#Region "Names and ranges"
        Public ReadOnly Property NamedRangeCount As Integer
            Get
                Return AllNames().Count
            End Get
        End Property

        ''' <summary>The defined name at a 1-based index (workbook names first, then each sheet's).</summary>
        Public Function GetNamedRange(pIndex As Integer) As TXlsNamedRange
            Dim _item = AllNames()(pIndex - 1)
            Dim _r = _item.Value.Ranges.FirstOrDefault()
            Dim _nr As TXlsNamedRange
            If _r Is Nothing Then
                _nr = New TXlsNamedRange(_item.Value.Name, 0, 0, 0, 0, 0)
            Else
                Dim _a = _r.RangeAddress
                _nr = New TXlsNamedRange(_item.Value.Name, _r.Worksheet.Position, _a.FirstAddress.RowNumber, _a.FirstAddress.ColumnNumber, _a.LastAddress.RowNumber, _a.LastAddress.ColumnNumber)
            End If
            _nr.NameSheetIndex = _item.Key
            _nr.RangeFormula = "=" & _item.Value.RefersTo
            Return _nr
        End Function

        Private Function AllNames() As List(Of KeyValuePair(Of Integer, IXLNamedRange))
            Dim _list = _xl.NamedRanges.Select(Function(n) New KeyValuePair(Of Integer, IXLNamedRange)(0, n)).ToList()
            For Each _ws In _xl.Worksheets
                _list.AddRange(_ws.NamedRanges.Select(Function(n) New KeyValuePair(Of Integer, IXLNamedRange)(_ws.Position, n)))
            Next
            Return _list
        End Function

        Public Sub SetNamedRange(pName As TXlsNamedRange)
            Dim _ws = Sheet(pName.SheetIndex)
            _xl.NamedRanges.Add(pName.Name, _ws.Range(pName.Top, pName.Left, pName.Bottom, pName.Right))
        End Sub

        ''' <summary>Inserts pCount copies of the source range at (pDestRow, pDestCol) of the active sheet, shifting
        ''' cells down or right; formulas are copied with their references moved.</summary>
        Public Sub InsertAndCopyRange(pSource As TXlsCellRange, pDestRow As Integer, pDestCol As Integer, pCount As Integer,
                                      pInsertMode As TFlxInsertMode, pCopyMode As TRangeCopyMode,
                                      Optional pSourceWorkbook As XlsFile = Nothing, Optional pSourceSheet As Integer = 0)
            Dim _ws = Sheet(_active)
            Dim _srcBook = If(pSourceWorkbook, Me)
            Dim _srcWs = _srcBook.Sheet(If(pSourceSheet > 0, pSourceSheet, _srcBook._active))
            Dim _down = pInsertMode = TFlxInsertMode.ShiftRangeDown OrElse pInsertMode = TFlxInsertMode.ShiftRowDown OrElse pInsertMode = TFlxInsertMode.NoneDown
            For _i = 0 To pCount - 1
                Dim _row = pDestRow + If(_down, _i * pSource.RowCount, 0)
                Dim _col = pDestCol + If(_down, 0, _i * pSource.ColCount)
                Select Case pInsertMode
                    Case TFlxInsertMode.ShiftRowDown : _ws.Row(_row).InsertRowsAbove(pSource.RowCount)
                    Case TFlxInsertMode.ShiftColRight : _ws.Column(_col).InsertColumnsBefore(pSource.ColCount)
                    Case TFlxInsertMode.ShiftRangeDown : _ws.Range(_row, _col, _row, _col + pSource.ColCount - 1).InsertRowsAbove(pSource.RowCount)
                    Case TFlxInsertMode.ShiftRangeRight : _ws.Range(_row, _col, _row + pSource.RowCount - 1, _col).InsertColumnsBefore(pSource.ColCount)
                End Select
                If pCopyMode <> TRangeCopyMode.None Then
                    Dim _src = _srcWs.Range(pSource.Top, pSource.Left, pSource.Bottom, pSource.Right)
                    ' the inserted rows/columns moved a source lying after them
                    If _srcWs Is _ws AndAlso _down AndAlso pSource.Top >= _row Then _src = _srcWs.Range(pSource.Top + pSource.RowCount, pSource.Left, pSource.Bottom + pSource.RowCount, pSource.Right)
                    _src.CopyTo(_ws.Cell(_row, _col))
                End If
            Next
        End Sub

        ''' <summary>Deletes a range of the active sheet, shifting the cells below up (or those to the right left).</summary>
        Public Sub DeleteRange(pRange As TXlsCellRange, pInsertMode As TFlxInsertMode)
            Dim _ws = Sheet(_active)
            Select Case pInsertMode
                Case TFlxInsertMode.ShiftRowDown : _ws.Rows(pRange.Top, pRange.Bottom).Delete()
                Case TFlxInsertMode.ShiftColRight : _ws.Columns(pRange.Left, pRange.Right).Delete()
                Case TFlxInsertMode.ShiftRangeRight : _ws.Range(pRange.Top, pRange.Left, pRange.Bottom, pRange.Right).Delete(XLShiftDeletedCells.ShiftCellsLeft)
                Case Else : _ws.Range(pRange.Top, pRange.Left, pRange.Bottom, pRange.Right).Delete(XLShiftDeletedCells.ShiftCellsUp)
            End Select
        End Sub
#End Region

    End Class

End Namespace
