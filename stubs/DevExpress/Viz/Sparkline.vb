' Stand-in for DevExpress.Sparkline: the sparkline views (area, line, bar, win-loss) with their colours, which draw a
' row of values into a rectangle with GDI.
Imports System.Drawing.Drawing2D

Namespace DevExpress.Sparkline

    Public MustInherit Class SparklineViewBase
        Public Property Color As Color = Color.SteelBlue
        Public Property MaxPointColor As Color = Color.Empty
        Public Property HighlightMaxPoint As Boolean

        ''' <summary>Draws the values left to right across the rectangle.</summary>
        Friend Sub Draw(g As Graphics, r As Rectangle, data As Double())
            If data Is Nothing OrElse data.Length = 0 OrElse r.Width <= 0 OrElse r.Height <= 0 Then Return
            Dim lo = Math.Min(0, data.Min()), hi = Math.Max(0, data.Max())
            If hi = lo Then hi = lo + 1
            Dim x = Function(i As Integer) CSng(r.X + If(data.Length = 1, r.Width / 2, i * (r.Width - 1) / (data.Length - 1)))
            Dim y = Function(v As Double) CSng(r.Bottom - 1 - (v - lo) / (hi - lo) * (r.Height - 2))
            g.SmoothingMode = SmoothingMode.AntiAlias
            DrawValues(g, r, data, x, y)
            If HighlightMaxPoint AndAlso Not MaxPointColor.IsEmpty Then
                Dim m = Array.IndexOf(data, data.Max())
                Using b As New SolidBrush(MaxPointColor)
                    g.FillEllipse(b, x(m) - 3, y(data(m)) - 3, 6, 6)
                End Using
            End If
        End Sub
        Friend MustOverride Sub DrawValues(g As Graphics, r As Rectangle, data As Double(), x As Func(Of Integer, Single), y As Func(Of Double, Single))
    End Class

    Public Class LineSparklineView
        Inherits SparklineViewBase
        Public Property MarkerColor As Color = Color.Empty
        Public Property MarkerSize As Integer = 5
        ''' <summary>
        ''' Only MarkerSize changes, so the max-point dot stays 6 pixels in this stub; DevExpress's
        ''' SetSizeForAllMarkers sizes every kind of marker, the max point included.
        ''' </summary>
        Public Sub SetSizeForAllMarkers(size As Integer)
            MarkerSize = size
        End Sub
        Friend Overrides Sub DrawValues(g As Graphics, r As Rectangle, data As Double(), x As Func(Of Integer, Single), y As Func(Of Double, Single))
            Dim pts = data.Select(Function(v, i) New PointF(x(i), y(v))).ToArray()
            If pts.Length > 1 Then
                Using p As New Pen(Color, 1.5F)
                    g.DrawLines(p, pts)
                End Using
            End If
            If Not MarkerColor.IsEmpty Then
                Using b As New SolidBrush(MarkerColor)
                    For Each p In pts
                        g.FillEllipse(b, p.X - MarkerSize / 2.0F, p.Y - MarkerSize / 2.0F, MarkerSize, MarkerSize)
                    Next
                End Using
            End If
        End Sub
    End Class

    Public Class AreaSparklineView
        Inherits LineSparklineView
        Public Property AreaOpacity As Byte = 135
        Friend Overrides Sub DrawValues(g As Graphics, r As Rectangle, data As Double(), x As Func(Of Integer, Single), y As Func(Of Double, Single))
            Dim pts = data.Select(Function(v, i) New PointF(x(i), y(v))).ToList()
            pts.Add(New PointF(pts.Last().X, y(0))) : pts.Add(New PointF(pts(0).X, y(0)))
            Using b As New SolidBrush(Color.FromArgb(AreaOpacity, Color))
                g.FillPolygon(b, pts.ToArray())
            End Using
            MyBase.DrawValues(g, r, data, x, y)
        End Sub
    End Class

    Public Class BarSparklineView
        Inherits SparklineViewBase
        Friend Overrides Sub DrawValues(g As Graphics, r As Rectangle, data As Double(), x As Func(Of Integer, Single), y As Func(Of Double, Single))
            Dim w = CSng(Math.Max(1, r.Width / data.Length - 1))
            Using b As New SolidBrush(Color)
                For i = 0 To data.Length - 1
                    g.FillRectangle(b, r.X + i * (w + 1), Math.Min(y(0), y(data(i))), w, CSng(Math.Max(1, Math.Abs(y(0) - y(data(i))))))
                Next
            End Using
        End Sub
    End Class

    Public Class WinLossSparklineView
        Inherits SparklineViewBase
        Friend Overrides Sub DrawValues(g As Graphics, r As Rectangle, data As Double(), x As Func(Of Integer, Single), y As Func(Of Double, Single))
            Dim w = CSng(Math.Max(1, r.Width / data.Length - 1)), h = r.Height / 2.0F - 1.0F
            For i = 0 To data.Length - 1
                If data(i) = 0 Then Continue For
                g.FillRectangle(If(data(i) > 0, Brushes.SeaGreen, Brushes.IndianRed), r.X + i * (w + 1), If(data(i) > 0, r.Y, r.Y + h + 2), w, h)
            Next
        End Sub
    End Class

End Namespace
