' Stand-in for DevExpress.XtraMap: a MapControl draws the shapes that a ShapefileLoader reads from .shp/.dbf streams,
' coloured by a ChoroplethColorizer from an attribute value, with titles, legend, tooltips, hit tests and selection.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports System.IO

Namespace DevExpress.XtraMap

    Public Enum VisibilityMode
        [Default]
        Visible
        Hidden
    End Enum
    Public Enum PredefinedColorSchema
        None
        Palette
        Gradient
    End Enum

    Public Class GeoPoint
        Public Property Latitude As Double
        Public Property Longitude As Double
        Public ReadOnly Property IsEmpty As Boolean
        Public Sub New()
            IsEmpty = True
        End Sub
        Public Sub New(latitude As Double, longitude As Double)
            Me.Latitude = latitude : Me.Longitude = longitude
        End Sub
    End Class

    Public Class MapItemAttribute
        Public Property Name As String
        Public Property Type As Type = GetType(String)
        Public Property Value As Object
        Public Overrides Function ToString() As String
            Return Name & " = " & If(Value, "").ToString()
        End Function
    End Class

    Public Class MapItemAttributeCollection
        Inherits Collection(Of MapItemAttribute)
        ''' <summary>The attribute of that name, or Nothing.</summary>
        Default Public Overloads ReadOnly Property Item(name As String) As MapItemAttribute
            Get
                Return Items.FirstOrDefault(Function(a) a.Name = name)
            End Get
        End Property
    End Class

    Partial Public Class MapItem
        Public ReadOnly Property Attributes As New MapItemAttributeCollection
        Public Property ToolTipPattern As String = ""
    End Class
    Partial Public Class MapShape
        Inherits MapItem
    End Class
    ''' <summary>A polygon or polyline shape: parts of (longitude, latitude) points.</summary>
    Partial Public Class MapPath
        Inherits MapShape
        Friend ReadOnly Parts As New List(Of PointF())
    End Class
    Partial Public Class MapDot
        Inherits MapShape
        Friend Location As PointF
    End Class

    Public Class FileLoadedEventArgs
        Inherits EventArgs
        Public Property Shapes As List(Of MapItem)
    End Class

    ''' <summary>Reads ESRI shapefile geometry (.shp) and its attribute table (.dbf).</summary>
    Partial Public Class ShapefileLoader
        Public Event FileLoaded As EventHandler(Of FileLoadedEventArgs)
        Friend Shapes As New List(Of MapItem)

        Public Sub LoadFromStream(shpStream As Stream, dbfStream As Stream)
            Dim shp = ReadAll(shpStream)
            Shapes = New List(Of MapItem)
            Dim pos = 100
            While pos + 12 <= shp.Length
                Dim len = (shp(pos + 4) << 24 Or shp(pos + 5) << 16 Or shp(pos + 6) << 8 Or shp(pos + 7)) * 2
                Dim c = pos + 8, type = BitConverter.ToInt32(shp, c)
                Select Case type
                    Case 1, 11, 21
                        Shapes.Add(New MapDot With {.Location = New PointF(CSng(BitConverter.ToDouble(shp, c + 4)), CSng(BitConverter.ToDouble(shp, c + 12)))})
                    Case Else
                        Dim p As New MapPath
                        If type = 3 OrElse type = 5 OrElse type = 13 OrElse type = 15 OrElse type = 23 OrElse type = 25 Then
                            Dim nParts = BitConverter.ToInt32(shp, c + 36), nPoints = BitConverter.ToInt32(shp, c + 40)
                            Dim pts = c + 44 + 4 * nParts
                            For i = 0 To nParts - 1
                                Dim a = BitConverter.ToInt32(shp, c + 44 + 4 * i), b = If(i < nParts - 1, BitConverter.ToInt32(shp, c + 48 + 4 * i), nPoints)
                                p.Parts.Add(Enumerable.Range(a, b - a).Select(Function(k) New PointF(CSng(BitConverter.ToDouble(shp, pts + 16 * k)), CSng(BitConverter.ToDouble(shp, pts + 16 * k + 8)))).ToArray())
                            Next
                        End If
                        Shapes.Add(p)
                End Select
                pos += 8 + len
            End While
            If dbfStream IsNot Nothing Then ReadDbf(ReadAll(dbfStream))
            RaiseEvent FileLoaded(Me, New FileLoadedEventArgs With {.Shapes = Shapes})
        End Sub

        Private Shared Function ReadAll(s As Stream) As Byte()
            Using m As New MemoryStream
                s.CopyTo(m)
                Return m.ToArray()
            End Using
        End Function

        Private Sub ReadDbf(dbf As Byte())
            If dbf.Length < 32 Then Return
            Dim n = BitConverter.ToInt32(dbf, 4), headLen = BitConverter.ToInt16(dbf, 8), recLen = BitConverter.ToInt16(dbf, 10)
            Dim fields As New List(Of Tuple(Of String, Char, Integer))
            Dim f = 32
            While f + 32 <= headLen AndAlso dbf(f) <> &HD
                fields.Add(Tuple.Create(Text.Encoding.ASCII.GetString(dbf, f, 11).Split(ChrW(0))(0).Trim(), ChrW(dbf(f + 11)), CInt(dbf(f + 16))))
                f += 32
            End While
            For r = 0 To Math.Min(n, Shapes.Count) - 1
                Dim o = headLen + r * recLen + 1
                For Each fd In fields
                    If o + fd.Item3 > dbf.Length Then Exit For
                    Dim s = Text.Encoding.UTF8.GetString(dbf, o, fd.Item3).Trim(ChrW(0), " "c)
                    Dim d As Double
                    If "NF".Contains(fd.Item2) AndAlso Double.TryParse(s, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, d) Then
                        Shapes(r).Attributes.Add(New MapItemAttribute With {.Name = fd.Item1, .Type = GetType(Double), .Value = d})
                    Else
                        Shapes(r).Attributes.Add(New MapItemAttribute With {.Name = fd.Item1, .Value = s})
                    End If
                    o += fd.Item3
                Next
            Next
        End Sub
    End Class

    Public Class ColorizerColorItem
        Public Property Color As Color
        Public Sub New()
        End Sub
        Public Sub New(color As Color)
            Me.Color = color
        End Sub
        Public Overrides Function ToString() As String
            Return ColorTranslator.ToHtml(Color)
        End Function
    End Class
    Public Class ColorizerColorItemCollection
        Inherits List(Of ColorizerColorItem)
    End Class
    Public Class DoubleCollection
        Inherits List(Of Double)
    End Class
    Public Class ShapeAttributeValueProvider
        Public Property AttributeName As String = ""
    End Class
    Public Class ColorListLegend
        Public Property Header As String = ""
        Public Property Description As String = ""
        Public Property RangeStopsFormat As String = ""
    End Class

    Partial Public MustInherit Class MapColorizer
        ''' <summary>The fill colour of a shape, or Empty when it has none.</summary>
        Friend MustOverride Function ColorOf(item As MapItem) As Color
    End Class

    ''' <summary>Colours a shape by where its value falls between the range stops.</summary>
    Partial Public Class ChoroplethColorizer
        Inherits MapColorizer
        Public ReadOnly Property ColorItems As New ColorizerColorItemCollection
        Public ReadOnly Property RangeStops As New DoubleCollection
        Public Property ValueProvider As ShapeAttributeValueProvider
        Public Property ApproximateColors As Boolean
        Public Property PredefinedColorSchema As PredefinedColorSchema
        Public Property Legend As ColorListLegend

        Friend Function Colors() As List(Of Color)
            If PredefinedColorSchema = PredefinedColorSchema.None OrElse RangeStops.Count = 0 Then Return ColorItems.Select(Function(c) c.Color).ToList()
            Dim n = RangeStops.Count
            Return Enumerable.Range(0, n).Select(Function(i) If(PredefinedColorSchema = PredefinedColorSchema.Gradient,
                Color.FromArgb(230 - 200 * i \ Math.Max(1, n - 1), 240 - 140 * i \ Math.Max(1, n - 1), 255 - 100 * i \ Math.Max(1, n - 1)),
                {Color.SteelBlue, Color.SeaGreen, Color.Goldenrod, Color.Coral, Color.MediumOrchid, Color.CadetBlue, Color.IndianRed}(i Mod 7))).ToList()
        End Function

        Friend Overrides Function ColorOf(item As MapItem) As Color
            Dim a = If(ValueProvider Is Nothing, Nothing, item.Attributes(ValueProvider.AttributeName))
            Dim cs = Colors()
            If a Is Nothing OrElse cs.Count = 0 OrElse RangeStops.Count = 0 Then Return Color.Empty
            Dim v = XtraPivotGrid.VizData.ToNumber(a.Value)
            Dim i = RangeStops.FindLastIndex(Function(s) s <= v)
            If i < 0 Then Return cs(0)
            i = Math.Min(i, cs.Count - 1)
            If Not ApproximateColors OrElse i + 1 >= Math.Min(cs.Count, RangeStops.Count) Then Return cs(i)
            Dim t = (v - RangeStops(i)) / Math.Max(1.0E-300, RangeStops(i + 1) - RangeStops(i))
            Dim mix = Function(x As Integer, y As Integer) CInt(x + (y - x) * Math.Min(1, t))
            Return Color.FromArgb(mix(cs(i).R, cs(i + 1).R), mix(cs(i).G, cs(i + 1).G), mix(cs(i).B, cs(i + 1).B))
        End Function
    End Class

    Partial Public Class VectorFileLayer
        Friend Map As MapControl
        Private _colorizer As MapColorizer, _loader As ShapefileLoader
        Public Property ShapeTitlesVisibility As VisibilityMode
        Public Property FileLoader As ShapefileLoader
            Get
                Return _loader
            End Get
            Set(value As ShapefileLoader)
                _loader = value
                Map?.Invalidate()
            End Set
        End Property
        Public Property Colorizer As MapColorizer
            Get
                Return _colorizer
            End Get
            Set(value As MapColorizer)
                _colorizer = value
                Map?.Invalidate()
            End Set
        End Property
        Friend ReadOnly Property Items As List(Of MapItem)
            Get
                Return If(_loader?.Shapes, New List(Of MapItem))
            End Get
        End Property
    End Class

    Public Class LayerCollection
        Inherits Collection(Of VectorFileLayer)
        Private ReadOnly _owner As MapControl
        Friend Sub New(owner As MapControl)
            _owner = owner
        End Sub
        Protected Overrides Sub InsertItem(index As Integer, item As VectorFileLayer)
            item.Map = _owner
            MyBase.InsertItem(index, item)
            _owner.Invalidate()
        End Sub
        Protected Overrides Sub ClearItems()
            MyBase.ClearItems()
            _owner.Invalidate()
        End Sub
    End Class

    Public Class DrawMapItemEventArgs
        Inherits EventArgs
        Public Property Item As MapItem
    End Class
    Public Class DrawMapShapeEventArgs
        Inherits DrawMapItemEventArgs
        Public Property Layer As VectorFileLayer
        Public Property TitleColor As Color = Color.Black
        Public Property ActualTitle As String = ""
    End Class
    Public Class MapSelectionChangedEventArgs
        Inherits EventArgs
        Public Property Selection As List(Of Object)
    End Class

    Public Class MapHitInfo
        Public Property HitPoint As Point
        Public Property MapPath As MapPath
        Public Property MapDot As MapDot
        Public ReadOnly Property InMapPath As Boolean
            Get
                Return MapPath IsNot Nothing
            End Get
        End Property
        Public ReadOnly Property InMapDot As Boolean
            Get
                Return MapDot IsNot Nothing
            End Get
        End Property
    End Class

    ''' <summary>Draws its layers' shapes (longitude/latitude, equirectangular), fitted to the control or around CenterPoint at ZoomLevel.</summary>
    Partial Public Class MapControl
        Inherits Control
        Implements ISupportInitialize, XtraPrinting.IPrintable

        Private ReadOnly _paths As New Dictionary(Of MapItem, GraphicsPath)
        Private ReadOnly _selection As New List(Of Object)
        Private ReadOnly _tip As New ToolTip
        Private _hover As MapItem, _zoom As Double = 1, _drag As Point?

        Public Event DrawMapItem As EventHandler(Of DrawMapItemEventArgs)
        Public Event SelectionChanged As EventHandler(Of MapSelectionChangedEventArgs)

        Public Sub New()
            Layers = New LayerCollection(Me)
            DoubleBuffered = True
            BackColor = Color.AliceBlue
        End Sub

        Public ReadOnly Property Layers As LayerCollection
        Public Property BorderStyle As XtraEditors.Controls.BorderStyles
        ''' <summary>A DevExpress.Utils.ToolTipController; shape tooltips are shown with a WinForms ToolTip.</summary>
        Public Property ToolTipController As Object
        Public Property CenterPoint As New GeoPoint
        Public Property ZoomLevel As Double
            Get
                Return _zoom
            End Get
            Set(value As Double)
                _zoom = Math.Max(1, Math.Min(20, value))
                Invalidate()
            End Set
        End Property
        ''' <summary>
        ''' The animated argument is ignored, so the centre jumps at once. DevExpress can animate
        ''' the move.
        ''' </summary>
        Public Sub SetCenterPoint(point As GeoPoint, animated As Boolean)
            CenterPoint = point
            Invalidate()
        End Sub

        ''' <summary>
        ''' An equirectangular projection that scales longitude and latitude alike. DevExpress maps
        ''' default to spherical Mercator, so shapes far from the equator keep different proportions
        ''' here.
        ''' </summary>
        Private Function Projection(items As IEnumerable(Of MapItem)) As Func(Of PointF, PointF)
            If Not CenterPoint.IsEmpty Then
                Dim sc = Width / (360 / 2 ^ (_zoom - 1)), cx = CenterPoint.Longitude, cy = CenterPoint.Latitude
                Return Function(p) New PointF(CSng(Width / 2 + (p.X - cx) * sc), CSng(Height / 2 - (p.Y - cy) * sc))
            End If
            Dim pts = items.SelectMany(Function(i) If(TypeOf i Is MapPath, CType(i, MapPath).Parts.SelectMany(Function(p) p), {CType(i, MapDot).Location})).ToList()
            If pts.Count = 0 Then Return Function(p) p
            Dim x0 = pts.Min(Function(p) p.X), x1 = pts.Max(Function(p) p.X), y0 = pts.Min(Function(p) p.Y), y1 = pts.Max(Function(p) p.Y)
            Dim s = Math.Min((Width - 20) / Math.Max(0.0001, x1 - x0), (Height - 20) / Math.Max(0.0001, y1 - y0))
            Return Function(p) New PointF(CSng(10 + (p.X - x0) * s), CSng(Height - 10 - (p.Y - y0) * s))
        End Function

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            Dim g = e.Graphics
            g.SmoothingMode = SmoothingMode.AntiAlias
            _paths.Clear()
            Dim legend As ChoroplethColorizer = Nothing
            For Each layer In Layers
                Dim proj = Projection(layer.Items)
                legend = If(TryCast(layer.Colorizer, ChoroplethColorizer), legend)
                For Each item In layer.Items
                    Dim gp As New GraphicsPath
                    If TypeOf item Is MapPath Then
                        For Each part In CType(item, MapPath).Parts.Where(Function(p) p.Length > 1)
                            gp.AddPolygon(part.Select(proj).ToArray())
                        Next
                    Else
                        Dim c = proj(CType(item, MapDot).Location)
                        gp.AddEllipse(c.X - 4, c.Y - 4, 8, 8)
                    End If
                    _paths(item) = gp
                    Dim fill = If(layer.Colorizer?.ColorOf(item), Color.Empty)
                    Using b As New SolidBrush(If(fill.IsEmpty, Color.Gainsboro, fill))
                        g.FillPath(b, gp)
                    End Using
                    g.DrawPath(If(_selection.Contains(item), New Pen(Color.Black, 2), Pens.DimGray), gp)
                    Dim de As New DrawMapShapeEventArgs With {.Item = item, .Layer = layer}
                    RaiseEvent DrawMapItem(Me, de)
                    ' Titles appear only when ShapeTitlesVisibility is Visible and a DrawMapItem
                    ' handler has set ActualTitle. DevExpress builds titles from the layer's
                    ' ShapeTitlesPattern, which this stub does not have.
                    If layer.ShapeTitlesVisibility = VisibilityMode.Visible AndAlso de.ActualTitle <> "" Then
                        Dim r = gp.GetBounds(), sz = g.MeasureString(de.ActualTitle, Font)
                        Using b As New SolidBrush(de.TitleColor)
                            g.DrawString(de.ActualTitle, Font, b, r.X + (r.Width - sz.Width) / 2, r.Y + (r.Height - sz.Height) / 2)
                        End Using
                    End If
                Next
            Next
            If legend IsNot Nothing Then DrawLegend(g, legend)
        End Sub

        Private Sub DrawLegend(g As Graphics, c As ChoroplethColorizer)
            Dim cs = c.Colors(), y = 8, n = Math.Min(cs.Count, c.RangeStops.Count)
            Using b As New SolidBrush(Color.FromArgb(200, Color.White))
                g.FillRectangle(b, 4, 4, 150, 8 + If(c.Legend?.Header <> "", 18, 0) + If(c.Legend?.Description <> "", 18, 0) + 15 * n)
            End Using
            Using bold As New Font(Font, FontStyle.Bold)
                If c.Legend?.Header <> "" Then g.DrawString(c.Legend.Header, bold, Brushes.Black, 8, y) : y += 18
            End Using
            If c.Legend?.Description <> "" Then g.DrawString(c.Legend.Description, Font, Brushes.DimGray, 8, y) : y += 18
            For i = 0 To n - 1
                Using b As New SolidBrush(cs(i))
                    g.FillRectangle(b, 8, y, 14, 12)
                End Using
                Dim t As String
                Try
                    t = c.RangeStops(i).ToString(If(c.Legend?.RangeStopsFormat, ""))
                Catch ex As FormatException
                    t = c.RangeStops(i).ToString()
                End Try
                g.DrawString(t, Font, Brushes.Black, 26, y - 1)
                y += 15
            Next
        End Sub

        Private Function ItemAt(pt As Point) As MapItem
            Return _paths.Reverse().FirstOrDefault(Function(p) p.Value.IsVisible(pt)).Key
        End Function

        Public Function CalcHitInfo(pt As Point) As MapHitInfo
            Dim i = ItemAt(pt)
            Return New MapHitInfo With {.HitPoint = pt, .MapPath = TryCast(i, MapPath), .MapDot = TryCast(i, MapDot)}
        End Function

        Protected Overrides Sub OnMouseClick(e As MouseEventArgs)
            If e.Button = MouseButtons.Left Then
                Dim i = ItemAt(e.Location)
                If (ModifierKeys And Keys.Control) = 0 Then _selection.Clear()
                If i IsNot Nothing AndAlso Not _selection.Remove(i) Then _selection.Add(i)
                Invalidate()
                RaiseEvent SelectionChanged(Me, New MapSelectionChangedEventArgs With {.Selection = _selection.ToList()})
            End If
            MyBase.OnMouseClick(e)
        End Sub

        Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
            If e.Button = MouseButtons.Left AndAlso Not CenterPoint.IsEmpty Then _drag = e.Location
            MyBase.OnMouseDown(e)
        End Sub
        Protected Overrides Sub OnMouseUp(e As MouseEventArgs)
            _drag = Nothing
            MyBase.OnMouseUp(e)
        End Sub

        Protected Overrides Sub OnMouseMove(e As MouseEventArgs)
            MyBase.OnMouseMove(e)
            If _drag.HasValue AndAlso (e.Location - New Size(_drag.Value)) <> Point.Empty Then
                Dim sc = Width / (360 / 2 ^ (_zoom - 1))
                CenterPoint = New GeoPoint(CenterPoint.Latitude + (e.Y - _drag.Value.Y) / sc, CenterPoint.Longitude - (e.X - _drag.Value.X) / sc)
                _drag = e.Location
                Invalidate()
                Return
            End If
            Dim i = ItemAt(e.Location)
            If i Is _hover Then Return
            _hover = i
            ' Only <br> becomes a line break, and every other tag is stripped. Placeholders such
            ' as {NAME} in ToolTipPattern are shown as typed, whereas DevExpress replaces them
            ' with the shape's attribute values.
            _tip.SetToolTip(Me, If(i Is Nothing, "", System.Text.RegularExpressions.Regex.Replace(If(i.ToolTipPattern, "").Replace("<br>", vbLf), "<[^>]+>", "")))
        End Sub

        Protected Overrides Sub OnMouseWheel(e As MouseEventArgs)
            MyBase.OnMouseWheel(e)
            If CenterPoint.IsEmpty Then Return
            ZoomLevel += Math.Sign(e.Delta) * 0.5
        End Sub

        ''' <summary>The shapes' attributes as tab-separated lines: the names, then one line per shape.</summary>
        Public Function GetPrintLines() As List(Of String) Implements XtraPrinting.IPrintable.GetPrintLines
            Dim items = Layers.SelectMany(Function(y) y.Items).ToList()
            Dim names = items.SelectMany(Function(i) i.Attributes.Select(Function(a) a.Name)).Distinct().ToList()
            Dim l As New List(Of String) From {String.Join(vbTab, names)}
            l.AddRange(items.Select(Function(i) String.Join(vbTab, names.Select(Function(n) i.Attributes(n)?.Value))))
            Return l
        End Function

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

End Namespace
