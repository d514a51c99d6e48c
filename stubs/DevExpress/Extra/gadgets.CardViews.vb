' Stand-in for DevExpress XtraGrid LayoutView (cards) and WinExplorerView (items): each row drawn as a card over the grid's table.
Imports System.Drawing
Imports System.Windows.Forms
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Base

Namespace DevExpress.XtraGrid.Views.Base
    ''' <summary>A card of a row as the card panel draws it: caption, text lines and an image.</summary>
    Friend Class CardContent
        Public Caption As String = String.Empty
        Public Lines As New List(Of String)
        Public Image As Image
        Public Group As String
    End Class

    ''' <summary>Draws the rows of a view as cards (in rows, wrapping); a click focuses the card's row.</summary>
    Friend Class CardPanel
        Inherits Panel

        Private ReadOnly _view As ColumnView
        Private ReadOnly _content As Func(Of Integer, CardContent)
        Private ReadOnly _bounds As New List(Of Rectangle)
        Friend CardWidth As Integer = 220
        Friend ImageSize As Integer = 0

        Public Sub New(view As ColumnView, content As Func(Of Integer, CardContent))
            _view = view
            _content = content
            Dock = DockStyle.Fill
            AutoScroll = True
            BackColor = SystemColors.Window
            DoubleBuffered = True
            SetStyle(ControlStyles.ResizeRedraw, True)
        End Sub

        ''' <summary>The panel of the view's grid (made on first use, in front of the table).</summary>
        Friend Shared Function Of_(view As ColumnView, content As Func(Of Integer, CardContent)) As CardPanel
            Dim g = view.GridControl
            If g Is Nothing Then Return Nothing
            Dim p = g.Controls.OfType(Of CardPanel)().FirstOrDefault()
            If p Is Nothing Then
                p = New CardPanel(view, content)
                g.Controls.Add(p)
                p.BringToFront()
            End If
            p.Invalidate()
            Return p
        End Function

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            Dim g = e.Graphics
            g.TranslateTransform(AutoScrollPosition.X, AutoScrollPosition.Y)
            _bounds.Clear()
            Dim x = 6, y = 6, rowH = 0
            Dim lastGroup As String = Nothing
            Using bold As New Font(Font, FontStyle.Bold), pen As New Pen(Color.Silver)
                For i = 0 To _view.RowCount - 1
                    Dim c = _content(i)
                    If c.Group IsNot Nothing AndAlso c.Group <> lastGroup Then
                        If x > 6 Then x = 6 : y += rowH + 6 : rowH = 0
                        g.DrawString(c.Group, bold, SystemBrushes.ControlText, x, y)
                        y += bold.Height + 4
                        lastGroup = c.Group
                    End If
                    Dim textH = bold.Height + 2 + c.Lines.Count * (Font.Height + 2)
                    Dim h = Math.Max(textH, If(c.Image IsNot Nothing, ImageSize, 0)) + 10
                    If x + CardWidth > Math.Max(ClientSize.Width, CardWidth + 12) Then x = 6 : y += rowH + 6 : rowH = 0
                    Dim r As New Rectangle(x, y, CardWidth, h)
                    _bounds.Add(r)
                    g.FillRectangle(If(i = _view.FocusedRowHandle, Brushes.LightSteelBlue, Brushes.WhiteSmoke), r)
                    g.DrawRectangle(pen, r)
                    Dim tx = r.X + 5
                    If c.Image IsNot Nothing AndAlso ImageSize > 0 Then
                        g.DrawImage(c.Image, New Rectangle(r.X + 5, r.Y + 5, ImageSize, ImageSize))
                        tx += ImageSize + 6
                    End If
                    Dim tw = r.Right - tx - 4
                    g.DrawString(c.Caption, bold, SystemBrushes.ControlText, New RectangleF(tx, r.Y + 5, tw, bold.Height))
                    Dim ly = r.Y + 5 + bold.Height + 2
                    For Each l In c.Lines
                        g.DrawString(l, Font, SystemBrushes.ControlText, New RectangleF(tx, ly, tw, Font.Height))
                        ly += Font.Height + 2
                    Next
                    x += CardWidth + 6
                    rowH = Math.Max(rowH, h)
                Next
            End Using
            Dim need As New Size(0, y + rowH + 6)
            If AutoScrollMinSize <> need Then AutoScrollMinSize = need
        End Sub

        Protected Overrides Sub OnMouseClick(e As MouseEventArgs)
            MyBase.OnMouseClick(e)
            Dim pt As New Point(e.X - AutoScrollPosition.X, e.Y - AutoScrollPosition.Y)
            Dim i = _bounds.FindIndex(Function(b) b.Contains(pt))
            If i < 0 Then Return
            _view.FocusCard(i)
            Invalidate()
        End Sub

        Protected Overrides Sub OnMouseDoubleClick(e As MouseEventArgs)
            MyBase.OnMouseDoubleClick(e)
            ' This stub always reports a left-button double click at the panel's own coordinates,
            ' whichever button was pressed and whether or not a card was hit, unlike DevExpress,
            ' whose DoubleClick reports the actual mouse button.
            _view.RaiseDoubleClick(New DevExpress.Utils.DXMouseEventArgs(MouseButtons.Left, 2, e.X, e.Y, 0))
        End Sub

        Protected Overrides Sub OnMouseUp(e As MouseEventArgs)
            MyBase.OnMouseUp(e)
            If e.Button = MouseButtons.Right Then _view.ShowContextMenu(e.Location)
        End Sub
    End Class

    Partial Public Class ColumnView
        ''' <summary>A card was clicked: its row becomes the focused row.</summary>
        Friend Overridable Sub FocusCard(rowHandle As Integer)
            FocusedRowHandle = rowHandle
        End Sub

        Friend Function CardText(rowHandle As Integer, column As GridColumn) As String
            If column Is Nothing OrElse rowHandle < 0 OrElse rowHandle >= Rows.Count Then Return String.Empty
            Return Convert.ToString(GetCellValue(Rows(rowHandle), column.FieldName))
        End Function
    End Class
End Namespace

Namespace DevExpress.XtraGrid.Views.Layout
    Partial Public Class LayoutView
        Public Overrides Sub RefreshData()
            MyBase.RefreshData()
            If GridControl IsNot Nothing AndAlso GridControl.MainView Is Me Then CardPanel.Of_(Me, AddressOf Card)
        End Sub

        ''' <summary>A card: "Card n" (or the caption format's first column) and one "Caption: value" line per visible column; an image value is drawn.</summary>
        Private Function Card(rowHandle As Integer) As CardContent
            ' The caption is always "Card" plus the row handle plus one, whatever the view's
            ' CardCaptionFormat holds, unlike DevExpress, where the LayoutView builds each card
            ' caption from that format. For example, row handle 0 gives "Card 1".
            Dim c As New CardContent With {.Caption = String.Format("{0} {1}", "Card", rowHandle + 1)}
            For Each col In Columns.Where(Function(x) x.Visible).OrderBy(Function(x) x.VisibleIndex)
                Dim v = GetCellValue(Rows(rowHandle), col.FieldName)
                If TypeOf v Is Image Then c.Image = CType(v, Image) : Continue For
                c.Lines.Add(col.GetCaption() & ": " & Convert.ToString(v))
            Next
            Return c
        End Function
    End Class
End Namespace

Namespace DevExpress.XtraGrid.Views.WinExplorer
    Partial Public Class WinExplorerView
        Public Overrides Sub RefreshData()
            MyBase.RefreshData()
            If GridControl IsNot Nothing AndAlso GridControl.MainView Is Me Then CardPanel.Of_(Me, AddressOf Item).ImageSize = If(ExtraLargeImages Is Nothing, 0, 64)
        End Sub

        Friend Overrides Sub FocusCard(rowHandle As Integer)
            MyBase.FocusCard(rowHandle)
            RaiseEvent ItemClick(Me, New WinExplorerViewItemClickEventArgs(rowHandle, New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0)))
        End Sub

        ''' <summary>An item: the text column (else the first column), the description column, its group and its image (by index column).</summary>
        Private Function Item(rowHandle As Integer) As CardContent
            Dim textCol = If(ColumnSet.TextColumn, Columns.FirstOrDefault(Function(x) x.Visible))
            Dim c As New CardContent With {.Caption = CardText(rowHandle, textCol)}
            If ColumnSet.DescriptionColumn IsNot Nothing Then c.Lines.Add(CardText(rowHandle, ColumnSet.DescriptionColumn))
            If ColumnSet.GroupColumn IsNot Nothing Then c.Group = CardText(rowHandle, ColumnSet.GroupColumn)
            Dim idxCol = If(ColumnSet.ExtraLargeImageIndexColumn, If(ColumnSet.LargeImageIndexColumn, If(ColumnSet.MediumImageIndexColumn, ColumnSet.SmallImageIndexColumn)))
            Dim imgs = TryCast(If(ExtraLargeImages, If(LargeImages, If(MediumImages, SmallImages))), DevExpress.Utils.ImageCollection)
            Dim idx As Integer
            If idxCol IsNot Nothing AndAlso imgs IsNot Nothing AndAlso Integer.TryParse(CardText(rowHandle, idxCol), idx) AndAlso idx >= 0 AndAlso idx < imgs.Images.Count Then c.Image = imgs.Images(idx)
            Return c
        End Function
    End Class
End Namespace
