' velvatix.BO core: BandReader, the column bands of a banded grid read from a header range of a report workbook.
Imports FlexCel.Core
Imports FlexCel.XlsAdapter

Namespace BO

    ''' <summary>
    ''' Reads the header range of a banded grid: its rows from the top are band captions, its last row the column (field)
    ''' names. A caption spans its own column and the empty cells right of it (up to the next caption of the band above);
    ''' a caption over a single column of the same name, or with nothing below it, is that column itself.
    ''' Example: row 1 "Region | Sales | (empty)", row 2 "Region | Q1 | Q2" gives Region, and Sales with Q1 and Q2.
    ''' </summary>
    Partial Public Class BandReader
        Private ReadOnly _xls As XlsFile
        Private ReadOnly _headerRange As String

        Public Sub New(pXls As XlsFile, pHeaderRange As String)
            _xls = pXls
            _headerRange = pHeaderRange
        End Sub

        ''' <summary>The top-level headers with their children; empty when the workbook has no such range.</summary>
        Public Function GetHeaders() As List(Of ColumnHead)
            If _xls Is Nothing Then Return New List(Of ColumnHead)
            For i = 1 To _xls.NamedRangeCount
                Dim n As TXlsNamedRange = _xls.GetNamedRange(i)
                If Not String.Equals(n.Name, _headerRange, StringComparison.OrdinalIgnoreCase) Then Continue For
                Dim sheet = If(n.SheetIndex > 0, n.SheetIndex, _xls.ActiveSheet)
                Return Heads(sheet, n.Top, n.Bottom, n.Left, n.Right)
            Next
            Return New List(Of ColumnHead)
        End Function

        Private Function Heads(pSheet As Integer, pRow As Integer, pBottom As Integer, pLeft As Integer, pRight As Integer) As List(Of ColumnHead)
            Dim res As New List(Of ColumnHead)
            Dim c = pLeft
            While c <= pRight
                Dim text = CellText(pSheet, pRow, c)
                If text = String.Empty Then
                    ' Nothing at this level above the column: its header is further down.
                    If pRow < pBottom Then res.AddRange(Heads(pSheet, pRow + 1, pBottom, c, c))
                    c += 1
                    Continue While
                End If
                Dim last = c
                While last < pRight AndAlso CellText(pSheet, pRow, last + 1) = String.Empty
                    last += 1
                End While
                Dim head As New ColumnHead(text)
                If pRow < pBottom Then
                    Dim below = Heads(pSheet, pRow + 1, pBottom, c, last)
                    If Not (below.Count = 1 AndAlso below(0).Name = text AndAlso below(0).Children.Count = 0) Then head.Children.AddRange(below)
                End If
                res.Add(head)
                c = last + 1
            End While
            Return res
        End Function

        Private Function CellText(pSheet As Integer, pRow As Integer, pCol As Integer) As String
            Dim v = _xls.GetCellValue(pSheet, pRow, pCol)
            If TypeOf v Is TFormula Then v = CType(v, TFormula).Result
            Return Convert.ToString(v).Trim()
        End Function
    End Class

End Namespace
