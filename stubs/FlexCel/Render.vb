' Stand-in for FlexCel.Render.FlexCelPrintDocument: prints the used cells of the workbook's active sheet (or of
' every sheet) as a plain grid of their values, page after page.
Imports System.Drawing.Printing
Imports FlexCel.Core
Imports FlexCel.XlsAdapter

Namespace FlexCel.Render

    Partial Public Class FlexCelPrintDocument
        Inherits PrintDocument
        Private _row As Integer, _sheet As Integer, _lastSheet As Integer

        Public Property Workbook As XlsFile
        ''' <summary>True prints every sheet, False only the active one.</summary>
        Public Property AllVisibleSheets As Boolean = True

        Public Sub New()
        End Sub

        Public Sub New(pWorkbook As XlsFile)
            Workbook = pWorkbook
        End Sub

        Protected Overrides Sub OnBeginPrint(e As PrintEventArgs)
            _row = 1
            If Workbook IsNot Nothing Then
                ' With AllVisibleSheets every sheet from 1 to SheetCount is printed, hidden ones
                ' too; FlexCel's print document skips hidden sheets.
                _sheet = If(AllVisibleSheets, 1, Workbook.ActiveSheet)
                _lastSheet = If(AllVisibleSheets, Workbook.SheetCount, Workbook.ActiveSheet)
            End If
            MyBase.OnBeginPrint(e)
        End Sub

        ''' <summary>
        ''' Cells print as plain value text in equal-width columns; FlexCel renders the sheet with
        ''' its formats, column widths and page setup.
        ''' </summary>
        Protected Overrides Sub OnPrintPage(e As PrintPageEventArgs)
            MyBase.OnPrintPage(e)
            If Workbook Is Nothing Then Return
            Dim _active = Workbook.ActiveSheet
            Workbook.ActiveSheet = _sheet
            Dim _cols = Workbook.ColCount, _rows = Workbook.RowCount
            Using _font As New Font("Arial", 8)
                Dim _h = _font.GetHeight(e.Graphics) + 4
                Dim _w = If(_cols = 0, 0, CSng(e.MarginBounds.Width) / _cols)
                Dim _y As Single = e.MarginBounds.Top
                Do While _row <= _rows AndAlso _y + _h <= e.MarginBounds.Bottom
                    For _c = 1 To _cols
                        Dim _v = Workbook.GetCellValue(_row, _c)
                        If TypeOf _v Is TFormula Then _v = CType(_v, TFormula).Result
                        Dim _box As New RectangleF(e.MarginBounds.Left + (_c - 1) * _w, _y, _w, _h)
                        e.Graphics.DrawString(Convert.ToString(_v), _font, Brushes.Black, _box)
                        e.Graphics.DrawRectangle(Pens.LightGray, _box.X, _box.Y, _box.Width, _box.Height)
                    Next
                    _y += _h
                    _row += 1
                Loop
            End Using
            Workbook.ActiveSheet = _active
            Dim _more = _row <= _rows
            If Not _more AndAlso _sheet < _lastSheet Then _sheet += 1 : _row = 1 : _more = True
            e.HasMorePages = _more
        End Sub
    End Class

End Namespace
