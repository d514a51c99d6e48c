' Stand-in for DevExpress.XtraSpreadsheet: a SpreadsheetControl shows the active worksheet of its Document in a
' DataGridView (values as displayed, formulas evaluated), takes edits and raises the spreadsheet events.
Imports System.IO
Imports DevExpress.Spreadsheet

Namespace DevExpress.XtraSpreadsheet

    ''' <summary>
    ''' Mirrors the workbook onto a DataGridView. Fill rebuilds the sheet tabs and the grid from the
    ''' active sheet's used range. It runs at construction, on each Changed event of the Workbook
    ''' and on a tab switch, and through BeginInvokeFill after each edit or Escape. An ended edit is
    ''' written back only when its text differs from the text shown when the edit began. The text is
    ''' tried in turn as a formula, number, Boolean, date and plain text, and then CellValueChanged
    ''' is raised. The _filling flag stops the tab handler from switching sheets while Fill refills
    ''' the tabs.
    ''' </summary>
    Public Enum SpreadsheetScrollbarVisibility
        Auto = 0
        Visible = 1
        Hidden = 2
    End Enum

    Public Enum SpreadsheetElementVisibility
        [Default] = 0
        Visible = 1
        Hidden = 2
    End Enum

    Public Enum SpreadsheetMenuType
        Cell
        Row
        Column
    End Enum

    Public Class SpreadsheetCellEventArgs
        Inherits EventArgs
        Public Property Cell As Cell
        Public Property OldValue As CellValue
        Public ReadOnly Property Value As CellValue
            Get
                Return Cell.Value
            End Get
        End Property
    End Class

    Public Class SpreadsheetCellCancelEventArgs
        Inherits ComponentModel.CancelEventArgs
        Public Property Cell As Cell
    End Class

    Public Class HyperlinkClickEventArgs
        Inherits EventArgs
        Public Property TargetUri As String
        ''' <summary>The range an internal link points to; Nothing for a link outside the workbook.</summary>
        Public Property TargetRange As Range
        Public Property Handled As Boolean
    End Class

    Public Class PopupMenuShowingEventArgs
        Inherits EventArgs
        Public Property MenuType As SpreadsheetMenuType
        ''' <summary>The menu to show; this stand-in offers none (Nothing).</summary>
        Public Property Menu As Object
    End Class

    Public Delegate Sub PopupMenuShowingEventHandler(sender As Object, e As PopupMenuShowingEventArgs)

    Public Class SpreadsheetScrollbarOptions
        ''' <summary>
        ''' Setting this calls nothing, unlike the view options, so in this stub it takes effect
        ''' only at the next Fill. In DevExpress a change to the options applies at once.
        ''' </summary>
        Public Property Visibility As SpreadsheetScrollbarVisibility
    End Class

    Public Class SpreadsheetTabSelectorOptions
        Public Property Visibility As SpreadsheetElementVisibility
    End Class

    Public Class SpreadsheetViewOptions
        Friend Owner As SpreadsheetControl
        Private _colHeaders As Boolean = True, _rowHeaders As Boolean = True
        Public Property ShowColumnHeaders As Boolean
            Get
                Return _colHeaders
            End Get
            Set(value As Boolean)
                _colHeaders = value : Owner?.ApplyOptions()
            End Set
        End Property
        Public Property ShowRowHeaders As Boolean
            Get
                Return _rowHeaders
            End Get
            Set(value As Boolean)
                _rowHeaders = value : Owner?.ApplyOptions()
            End Set
        End Property
    End Class

    Public Class SpreadsheetControlOptions
        Public ReadOnly Property VerticalScrollbar As New SpreadsheetScrollbarOptions
        Public ReadOnly Property HorizontalScrollbar As New SpreadsheetScrollbarOptions
        Public ReadOnly Property TabSelector As New SpreadsheetTabSelectorOptions
        Public ReadOnly Property View As New SpreadsheetViewOptions
    End Class

    Partial Public Class SpreadsheetControl
        Inherits Control
        Implements XtraPrinting.IPrintable
        Private ReadOnly _grid As New DataGridView With {.Dock = DockStyle.Fill, .AllowUserToAddRows = False,
            .AllowUserToDeleteRows = False, .SelectionMode = DataGridViewSelectionMode.CellSelect, .RowHeadersWidth = 50}
        Private ReadOnly _tabs As New TabControl With {.Dock = DockStyle.Bottom, .Height = 22}
        Private WithEvents _document As New Workbook
        Private _filling As Boolean

        Public Event CellBeginEdit As EventHandler(Of SpreadsheetCellCancelEventArgs)
        Public Event CellValueChanged As EventHandler(Of SpreadsheetCellEventArgs)
        Public Event HyperlinkClick As EventHandler(Of HyperlinkClickEventArgs)
        Public Event DocumentLoaded As EventHandler
        Public Event PopupMenuShowing As PopupMenuShowingEventHandler

        Public ReadOnly Property Options As New SpreadsheetControlOptions
        ''' <summary>
        ''' Only stored: nothing in this stub reads it, so it draws no border, unlike DevExpress,
        ''' where it sets the control's border.
        ''' </summary>
        Public Property BorderStyle As XtraEditors.Controls.BorderStyles
        Public Property [ReadOnly] As Boolean

        Public Sub New()
            Options.View.Owner = Me
            Controls.Add(_grid)
            Controls.Add(_tabs)
            AddHandler _grid.CellBeginEdit, AddressOf Grid_CellBeginEdit
            AddHandler _grid.CellEndEdit, AddressOf Grid_CellEndEdit
            AddHandler _grid.EditingControlShowing, AddressOf Grid_EditingControlShowing
            AddHandler _grid.CellDoubleClick, Sub(s, e) OnMouseDoubleClick(New MouseEventArgs(MouseButtons.Left, 2, PointToClient(MousePosition).X, PointToClient(MousePosition).Y, 0))
            AddHandler _grid.KeyDown, Sub(s, e) OnKeyDown(e)
            AddHandler _grid.CellClick, AddressOf Grid_CellClick
            AddHandler _grid.CellMouseClick, Sub(s, e)
                                                 If e.Button = MouseButtons.Right Then RaiseEvent PopupMenuShowing(Me, New PopupMenuShowingEventArgs With {.MenuType = SpreadsheetMenuType.Cell})
                                             End Sub
            AddHandler _tabs.SelectedIndexChanged, Sub(s, e)
                                                       If _filling OrElse _tabs.SelectedIndex < 0 Then Return
                                                       Document.Worksheets.ActiveWorksheet = Document.Worksheets(_tabs.SelectedIndex)
                                                       Fill()
                                                   End Sub
            Fill()
        End Sub

        Public ReadOnly Property Document As IWorkbook
            Get
                Return _document
            End Get
        End Property

        Public ReadOnly Property ActiveWorksheet As Worksheet
            Get
                Return _document.Worksheets.ActiveWorksheet
            End Get
        End Property

        Public ReadOnly Property ActiveCell As Cell
            Get
                Dim _c = _grid.CurrentCell
                Return ActiveWorksheet.Cells(If(_c Is Nothing, 0, _c.RowIndex), If(_c Is Nothing, 0, _c.ColumnIndex))
            End Get
        End Property

        ''' <summary>The cell under a point of the control, Nothing outside the cells.</summary>
        Public Function GetCellFromPoint(pPoint As PointF) As Cell
            Dim _hit = _grid.HitTest(CInt(pPoint.X), CInt(pPoint.Y))
            If _hit.RowIndex < 0 OrElse _hit.ColumnIndex < 0 Then Return Nothing
            Return ActiveWorksheet.Cells(_hit.RowIndex, _hit.ColumnIndex)
        End Function

        Public Function LoadDocument(pStream As Stream, pFormat As Spreadsheet.DocumentFormat) As Boolean
            _document.LoadDocument(pStream, pFormat)
            RaiseEvent DocumentLoaded(Me, EventArgs.Empty)
            Return True
        End Function
        Public Function LoadDocument(pFileName As String) As Boolean
            _document.LoadDocument(pFileName)
            RaiseEvent DocumentLoaded(Me, EventArgs.Empty)
            Return True
        End Function
        Public Sub SaveDocument(pStream As Stream, pFormat As Spreadsheet.DocumentFormat)
            _document.SaveDocument(pStream, pFormat)
        End Sub
        Public Sub SaveDocument(pFileName As String, Optional pFormat As Spreadsheet.DocumentFormat = Spreadsheet.DocumentFormat.OpenXml)
            _document.SaveDocument(pFileName, pFormat)
        End Sub

        ''' <summary>Prints the used rows of the active sheet, the cells as displayed, tab-separated.</summary>
        Public Function GetPrintLines() As List(Of String) Implements XtraPrinting.IPrintable.GetPrintLines
            Dim _lines As New List(Of String), _used = ActiveWorksheet.XLSheet.RangeUsed()
            If _used Is Nothing Then Return _lines
            Dim _last = _used.RangeAddress.LastAddress
            For _r = 0 To _last.RowNumber - 1
                _lines.Add(String.Join(vbTab, Enumerable.Range(0, _last.ColumnNumber).Select(Function(c) ActiveWorksheet.Cells(_r, c).DisplayText)))
            Next
            Return _lines
        End Function

        Private Sub Document_Changed(sender As Object, e As EventArgs) Handles _document.Changed
            Fill()
        End Sub

        Friend Sub ApplyOptions()
            _grid.ColumnHeadersVisible = Options.View.ShowColumnHeaders
            _grid.RowHeadersVisible = Options.View.ShowRowHeaders
            _tabs.Visible = Options.TabSelector.Visibility <> SpreadsheetElementVisibility.Hidden
            ' Visible and Auto both give the grid scrollbars that appear only when its content
            ' overflows. In this stub, Visible does not keep a bar shown, unlike DevExpress, where
            ' Visible always shows it.
            _grid.ScrollBars = If(Options.VerticalScrollbar.Visibility = SpreadsheetScrollbarVisibility.Hidden, ScrollBars.None, ScrollBars.Vertical) Or
                               If(Options.HorizontalScrollbar.Visibility = SpreadsheetScrollbarVisibility.Hidden, ScrollBars.None, ScrollBars.Horizontal)
        End Sub

        ''' <summary>Shows the used part of the active sheet (at least 26 columns by 50 rows); the current cell and the
        ''' scroll position stay where they were.</summary>
        Private Sub Fill()
            _filling = True
            Dim _current = _grid.CurrentCell, _top = _grid.FirstDisplayedScrollingRowIndex
            Dim _at As Point? = Nothing
            If _current IsNot Nothing Then _at = New Point(_current.ColumnIndex, _current.RowIndex)
            _tabs.TabPages.Clear()
            For Each _ws In _document.Worksheets
                _tabs.TabPages.Add(_ws.Name)
            Next
            Dim _sheet = ActiveWorksheet
            _tabs.SelectedIndex = _document.Worksheets.IndexOf(_sheet)
            Dim _used = _sheet.XLSheet.RangeUsed()
            Dim _rows = Math.Max(50, If(_used Is Nothing, 0, _used.RangeAddress.LastAddress.RowNumber))
            Dim _cols = Math.Max(26, If(_used Is Nothing, 0, _used.RangeAddress.LastAddress.ColumnNumber))
            _grid.Rows.Clear()
            _grid.Columns.Clear()
            For _c = 1 To _cols
                _grid.Columns.Add("C" & _c, ClosedXML.Excel.XLHelper.GetColumnLetterFromNumber(_c))
                _grid.Columns(_c - 1).SortMode = DataGridViewColumnSortMode.NotSortable
            Next
            _grid.Rows.Add(_rows)
            For _r = 0 To _rows - 1
                _grid.Rows(_r).HeaderCell.Value = (_r + 1).ToString()
            Next
            If _used IsNot Nothing Then
                For Each _xc In _sheet.XLSheet.CellsUsed()
                    Dim _cell = New Cell(_sheet, _xc)
                    _grid(_cell.ColumnIndex, _cell.RowIndex).Value = _cell.DisplayText
                Next
            End If
            ApplyOptions()
            If _at.HasValue AndAlso _at.Value.Y < _grid.RowCount AndAlso _at.Value.X < _grid.ColumnCount Then _grid.CurrentCell = _grid(_at.Value.X, _at.Value.Y)
            If _top > 0 AndAlso _top < _grid.RowCount Then _grid.FirstDisplayedScrollingRowIndex = _top
            _filling = False
        End Sub

        Private Sub Grid_CellBeginEdit(sender As Object, e As DataGridViewCellCancelEventArgs)
            Dim _cell = ActiveWorksheet.Cells(e.RowIndex, e.ColumnIndex)
            Dim _args As New SpreadsheetCellCancelEventArgs With {.Cell = _cell, .Cancel = [ReadOnly]}
            RaiseEvent CellBeginEdit(Me, _args)
            e.Cancel = _args.Cancel
            _shownText = Convert.ToString(_grid(e.ColumnIndex, e.RowIndex).Value)
        End Sub

        ''' <summary>The text shown in the cell when its edit began: a cell left as it was is not written again.</summary>
        Private _shownText As String

        ''' <summary>A formula cell is edited as its formula; the cell goes on showing its result.</summary>
        Private Sub Grid_EditingControlShowing(sender As Object, e As DataGridViewEditingControlShowingEventArgs)
            Dim _c = _grid.CurrentCell
            If _c Is Nothing Then Return
            Dim _cell = ActiveWorksheet.Cells(_c.RowIndex, _c.ColumnIndex)
            If _cell.HasFormula Then e.Control.Text = _cell.Formula
            RemoveHandler e.Control.PreviewKeyDown, AddressOf EditingControl_PreviewKeyDown
            AddHandler e.Control.PreviewKeyDown, AddressOf EditingControl_PreviewKeyDown
        End Sub

        ''' <summary>Escape drops the edit: the cell shows its value again and the keyboard goes back to the grid.</summary>
        Private Sub EditingControl_PreviewKeyDown(sender As Object, e As PreviewKeyDownEventArgs)
            If e.KeyCode = Keys.Escape Then BeginInvokeFill()
        End Sub

        Private Sub Grid_CellEndEdit(sender As Object, e As DataGridViewCellEventArgs)
            Dim _cell = ActiveWorksheet.Cells(e.RowIndex, e.ColumnIndex)
            Dim _old = _cell.Value
            Dim _text = Convert.ToString(_grid(e.ColumnIndex, e.RowIndex).Value)
            Dim _num As Double, _date As Date
            If _text = _shownText Then
                BeginInvokeFill()
                Return
            End If
            If _text.StartsWith("=") Then
                _cell.Formula = _text
            ElseIf Double.TryParse(_text, _num) Then
                _cell.SetValue(_num)
            ElseIf _text.Equals("TRUE", StringComparison.OrdinalIgnoreCase) OrElse _text.Equals("FALSE", StringComparison.OrdinalIgnoreCase) Then
                _cell.SetValue(_text.Equals("TRUE", StringComparison.OrdinalIgnoreCase))
            ElseIf System.Text.RegularExpressions.Regex.IsMatch(_text, "^\d{1,4}[-/.]\d{1,2}[-/.]\d{1,4}$") AndAlso Date.TryParse(_text, _date) Then
                ' a typed date becomes a date, as in a spreadsheet
                _cell.SetValue(_date)
            Else
                _cell.SetValue(_text)
            End If
            RaiseEvent CellValueChanged(Me, New SpreadsheetCellEventArgs With {.Cell = _cell, .OldValue = _old})
            BeginInvokeFill()
        End Sub

        ''' <summary>Shows the sheet again once the edit has ended; the keyboard stays in the grid for the next cell.</summary>
        Private Sub BeginInvokeFill()
            If Not IsHandleCreated Then Fill() : Return
            BeginInvoke(New MethodInvoker(Sub()
                                              Fill()
                                              _grid.Focus()
                                          End Sub))
        End Sub

        Private Sub Grid_CellClick(sender As Object, e As DataGridViewCellEventArgs)
            If e.RowIndex < 0 OrElse e.ColumnIndex < 0 Then Return
            Dim _link = ActiveWorksheet.Cells(e.RowIndex, e.ColumnIndex).Hyperlink
            If String.IsNullOrEmpty(_link) Then Return
            Dim _args As New HyperlinkClickEventArgs With {.TargetUri = _link}
            If Not _link.Contains("://") Then
                Try
                    Dim _parts = _link.Split("!"c)
                    Dim _ws = If(_parts.Length > 1, _document.Worksheets(_parts(0).Trim("'"c)), ActiveWorksheet)
                    _args.TargetRange = _ws.Range(_parts.Last())
                Catch
                End Try
            End If
            RaiseEvent HyperlinkClick(Me, _args)
            If Not _args.Handled AndAlso _args.TargetRange IsNot Nothing Then
                _document.Worksheets.ActiveWorksheet = _args.TargetRange.Worksheet
                Fill()
                _grid.CurrentCell = _grid(_args.TargetRange.LeftColumnIndex, _args.TargetRange.TopRowIndex)
            End If
        End Sub
    End Class

End Namespace
