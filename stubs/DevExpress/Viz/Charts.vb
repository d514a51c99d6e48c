' Stand-in for DevExpress.XtraCharts: a ChartControl draws its titles, legend and series points (bar or line) from
' its DataSource (ArgumentDataMember, ValueDataMembers, SummaryFunction) or from a PivotGridControl's cells, with GDI.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.IO
Imports System.Text.RegularExpressions

Namespace DevExpress.XtraCharts

    ''' <summary>
    ''' Only Bar and Line exist in this stub. The DevExpress ViewType enumeration also has pie,
    ''' area, point and many other views, and no other kind of series is drawn here.
    ''' </summary>
    Public Enum ViewType
        Bar
        Line
    End Enum

    Public Class ValueDataMemberCollection
        Inherits List(Of String)
        Public Overloads Sub AddRange(members As String())
            MyBase.AddRange(members.Select(Function(m) m.Trim()))
        End Sub
    End Class

    Partial Public Class Series
        Friend Owner As ChartControl
        Public Property Name As String = ""
        Public Property LegendText As String = ""
        Public Property ArgumentDataMember As String = ""
        Public ReadOnly Property ValueDataMembers As New ValueDataMemberCollection
        ''' <summary>Aggregate of the values that share an argument, e.g. "SUM([Amount])" (SUM, AVERAGE, COUNT, MIN, MAX).</summary>
        Public Property SummaryFunction As String = ""
        Public Property LabelsVisibility As Utils.DefaultBoolean = Utils.DefaultBoolean.Default
        Friend Property View As ViewType
        Public Sub New()
        End Sub
        Public Sub New(name As String, view As ViewType)
            Me.Name = name : Me.View = view
        End Sub
        Public Overrides Function ToString() As String
            Return Name
        End Function
    End Class

    Partial Public Class SeriesCollection
        Inherits Collection(Of Series)
        Private ReadOnly _owner As ChartControl
        Friend Sub New(owner As ChartControl)
            _owner = owner
        End Sub
        Public Sub AddRange(series As Series())
            For Each s In series
                Add(s)
            Next
        End Sub
        Protected Overrides Sub InsertItem(index As Integer, item As Series)
            item.Owner = _owner
            MyBase.InsertItem(index, item)
            _owner.Invalidate()
        End Sub
        Protected Overrides Sub RemoveItem(index As Integer)
            MyBase.RemoveItem(index)
            _owner.Invalidate()
        End Sub
        Protected Overrides Sub ClearItems()
            MyBase.ClearItems()
            _owner.Invalidate()
        End Sub
    End Class

    Partial Public Class ChartTitle
        Friend Owner As ChartControl
        Private _text As String = ""
        Public Property Text As String
            Get
                Return _text
            End Get
            Set(value As String)
                _text = If(value, "")
                Owner?.Invalidate()
            End Set
        End Property
    End Class

    Partial Public Class ChartTitleCollection
        Inherits Collection(Of ChartTitle)
        Private ReadOnly _owner As ChartControl
        Friend Sub New(owner As ChartControl)
            _owner = owner
        End Sub
        Protected Overrides Sub InsertItem(index As Integer, item As ChartTitle)
            item.Owner = _owner
            MyBase.InsertItem(index, item)
            _owner.Invalidate()
        End Sub
        Protected Overrides Sub ClearItems()
            MyBase.ClearItems()
            _owner.Invalidate()
        End Sub
    End Class

    Public Class RectangularBorder
        Public Property Visibility As Utils.DefaultBoolean = Utils.DefaultBoolean.Default
    End Class

    Public Class PivotGridDataSourceOptions
        Public Property RetrieveEmptyCells As Boolean = True
        Public Property SelectionOnly As Boolean
    End Class

    ''' <summary>The named colour sets a chart can draw its series with.</summary>
    Public Class PaletteRepository
        ''' <summary>
        ''' This stub defines only five palettes, with colours of its own. DevExpress ships many
        ''' more named palettes. Here, a PaletteName that is not one of these keys is painted with
        ''' Default.
        ''' </summary>
        Friend Shared ReadOnly Palettes As New Dictionary(Of String, Color()) From {
            {"Default", {Color.SteelBlue, Color.IndianRed, Color.OliveDrab, Color.DarkOrange, Color.MediumPurple, Color.Teal}},
            {"Paper", {Color.FromArgb(74, 134, 232), Color.FromArgb(255, 153, 0), Color.FromArgb(106, 168, 79), Color.FromArgb(204, 65, 37), Color.FromArgb(142, 124, 195), Color.FromArgb(241, 194, 50)}},
            {"Office", {Color.FromArgb(79, 129, 189), Color.FromArgb(192, 80, 77), Color.FromArgb(155, 187, 89), Color.FromArgb(128, 100, 162), Color.FromArgb(75, 172, 198), Color.FromArgb(247, 150, 70)}},
            {"Grayscale", {Color.DimGray, Color.DarkGray, Color.Gray, Color.Silver, Color.Black, Color.LightGray}},
            {"Nature Colors", {Color.ForestGreen, Color.SaddleBrown, Color.Goldenrod, Color.CadetBlue, Color.OliveDrab, Color.Sienna}}}
        Public ReadOnly Property PaletteNames As String()
            Get
                Return Palettes.Keys.ToArray()
            End Get
        End Property
    End Class

    Partial Public Class ChartControl
        Inherits Control
        Implements ISupportInitialize

        Private _dataSource As Object, _palette As String = "Default"
        Public Sub New()
            Series = New SeriesCollection(Me)
            Titles = New ChartTitleCollection(Me)
            DoubleBuffered = True
            BackColor = Color.White
        End Sub

        Public ReadOnly Property Series As SeriesCollection
        Public ReadOnly Property Titles As ChartTitleCollection
        Public ReadOnly Property BorderOptions As New RectangularBorder
        Public ReadOnly Property PivotGridDataSourceOptions As New PivotGridDataSourceOptions
        Public ReadOnly Property PaletteRepository As New PaletteRepository
        Public Property RuntimeHitTesting As Boolean
        Public Property PaletteName As String
            Get
                Return _palette
            End Get
            Set(value As String)
                _palette = value
                Invalidate()
            End Set
        End Property
        Public Property SeriesSerializable As Series()
            Get
                Return Series.ToArray()
            End Get
            Set(value As Series())
                Series.Clear()
                Series.AddRange(value)
            End Set
        End Property
        ''' <summary>A table or list, or a PivotGridControl whose (selected) cells become the points.</summary>
        Public Property DataSource As Object
            Get
                Return _dataSource
            End Get
            Set(value As Object)
                Dim p = TryCast(_dataSource, XtraPivotGrid.PivotGridControl)
                If p IsNot Nothing Then RemoveHandler p.Grid.SelectionChanged, AddressOf SourceChanged
                _dataSource = value
                p = TryCast(value, XtraPivotGrid.PivotGridControl)
                If p IsNot Nothing Then AddHandler p.Grid.SelectionChanged, AddressOf SourceChanged
                Invalidate()
            End Set
        End Property
        Private Sub SourceChanged(sender As Object, e As EventArgs)
            Invalidate()
        End Sub

        ''' <summary>Name, colour index, view and (argument, value) points of each series to draw.</summary>
        Private Function Plot() As List(Of Tuple(Of String, ViewType, List(Of KeyValuePair(Of String, Double)), Boolean))
            Dim r As New List(Of Tuple(Of String, ViewType, List(Of KeyValuePair(Of String, Double)), Boolean))
            Dim pivot = TryCast(_dataSource, XtraPivotGrid.PivotGridControl)
            If pivot IsNot Nothing Then
                For Each g In pivot.ChartPoints(PivotGridDataSourceOptions.SelectionOnly, PivotGridDataSourceOptions.RetrieveEmptyCells).GroupBy(Function(p) p.Item2)
                    r.Add(Tuple.Create(g.Key, ViewType.Bar, g.Select(Function(p) New KeyValuePair(Of String, Double)(p.Item1, p.Item3)).ToList(), False))
                Next
                Return r
            End If
            Dim t = XtraPivotGrid.VizData.ToTable(_dataSource)
            If t Is Nothing Then Return r
            For Each s In Series
                If s.ValueDataMembers.Count = 0 OrElse Not t.Columns.Contains(s.ValueDataMembers(0)) Then Continue For
                Dim arg = Function(row As DataRow) If(t.Columns.Contains(s.ArgumentDataMember), row(s.ArgumentDataMember).ToString(), CStr(t.Rows.IndexOf(row) + 1))
                ' Only the function name in front of the parenthesis is read, and the aggregate
                ' always runs over ValueDataMembers(0). DevExpress aggregates the column named
                ' inside the brackets, so SUM([Other]) sums Other there but the first value member
                ' here. A name that matches none of the cases below, such as FOO, falls through to
                ' a sum.
                Dim fn = Regex.Match(s.SummaryFunction, "^\s*(\w+)\s*\(").Groups(1).Value.ToUpper()
                Dim pts = From row In t.Rows.Cast(Of DataRow) Group row By a = arg(row) Into g = Group
                          Let vals = g.Select(Function(x) XtraPivotGrid.VizData.ToNumber(x(s.ValueDataMembers(0))))
                          Select New KeyValuePair(Of String, Double)(a, If(fn = "COUNT", vals.Count(), If(fn = "AVERAGE" OrElse fn = "AVG", vals.Average(),
                              If(fn = "MIN", vals.Min(), If(fn = "MAX", vals.Max(), If(fn = "" AndAlso vals.Count = 1, vals(0), vals.Sum()))))))
                r.Add(Tuple.Create(If(s.LegendText = "", s.Name, s.LegendText), s.View, pts.ToList(), s.LabelsVisibility = Utils.DefaultBoolean.True))
            Next
            Return r
        End Function

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            Dim g = e.Graphics
            g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
            Dim top = 4
            For i = 0 To Titles.Count - 1
                If Titles(i).Text = "" Then Continue For
                Using f As New Font(Font.FontFamily, If(i = 0, 14, 10), If(i = 0, FontStyle.Bold, FontStyle.Regular))
                    Dim sz = g.MeasureString(Titles(i).Text, f)
                    g.DrawString(Titles(i).Text, f, Brushes.Black, (Width - sz.Width) / 2, top)
                    top += CInt(sz.Height) + 2
                End Using
            Next
            Dim data = ShownPlot()
            If data.Count = 0 Then Return
            Dim colors = If(PaletteRepository.Palettes.ContainsKey(_palette), PaletteRepository.Palettes(_palette), PaletteRepository.Palettes("Default"))
            Dim args = data.SelectMany(Function(d) d.Item3.Select(Function(p) p.Key)).Distinct().ToList()
            Dim vals = data.SelectMany(Function(d) d.Item3.Select(Function(p) p.Value)).ToList()
            Dim maxV = Math.Max(0, If(vals.Count = 0, 1, vals.Max())), minV = Math.Min(0, If(vals.Count = 0, 0, vals.Min()))
            If maxV = minV Then maxV = minV + 1
            Dim area As New Rectangle(60, top + 10, Width - 60 - 130, Height - top - 10 - 40)
            If area.Width < 20 OrElse area.Height < 20 OrElse args.Count = 0 Then Return
            Dim y = Function(v As Double) CSng(area.Bottom - (v - minV) / (maxV - minV) * area.Height)
            For i = 0 To 5
                Dim v = minV + (maxV - minV) * i / 5
                g.DrawLine(Pens.Gainsboro, area.Left, y(v), area.Right, y(v))
                g.DrawString(v.ToString("#,##0.##"), Font, Brushes.Gray, 2, y(v) - 7)
            Next
            g.DrawLine(Pens.Gray, area.Left, y(0), area.Right, y(0))
            Dim slot = area.Width / args.Count
            For i = 0 To args.Count - 1
                g.DrawString(args(i), Font, Brushes.Black, New RectangleF(CSng(area.Left + i * slot), area.Bottom + 2, CSng(slot), 36),
                             New StringFormat With {.Alignment = StringAlignment.Center, .Trimming = StringTrimming.EllipsisCharacter})
            Next
            Dim bars = data.Where(Function(d) d.Item2 = ViewType.Bar).ToList()
            For si = 0 To data.Count - 1
                Dim d = data(si), c = colors(si Mod colors.Length)
                Dim pts As New List(Of PointF)
                For Each p In d.Item3
                    Dim ai = args.IndexOf(p.Key)
                    If d.Item2 = ViewType.Bar Then
                        Dim bw = slot * 0.8 / bars.Count, x = area.Left + ai * slot + slot * 0.1 + bars.IndexOf(d) * bw
                        Using b As New SolidBrush(c)
                            g.FillRectangle(b, CSng(x), Math.Min(y(0), y(p.Value)), CSng(Math.Max(1, bw - 1)), Math.Abs(y(0) - y(p.Value)))
                        End Using
                        If d.Item4 Then g.DrawString(p.Value.ToString("#,##0.##"), Font, Brushes.Black, CSng(x), y(p.Value) - 14)
                    Else
                        pts.Add(New PointF(CSng(area.Left + (ai + 0.5) * slot), y(p.Value)))
                        If d.Item4 Then g.DrawString(p.Value.ToString("#,##0.##"), Font, Brushes.Black, pts.Last().X, pts.Last().Y - 14)
                    End If
                Next
                If pts.Count > 1 Then
                    Using pen As New Pen(c, 2)
                        g.DrawLines(pen, pts.ToArray())
                    End Using
                End If
                Using b As New SolidBrush(c)
                    g.FillRectangle(b, area.Right + 10, area.Top + si * 18, 12, 12)
                End Using
                g.DrawString(d.Item1, Font, Brushes.Black, area.Right + 26, area.Top + si * 18 - 1)
            Next
        End Sub

#Region "Layout"
        ''' <summary>Writes the series, titles and palette as XML.</summary>
        Public Sub SaveToStream(stream As Stream)
            Dim x = <Chart Palette=<%= _palette %>>
                        <%= From s In Series Select <Series Name=<%= s.Name %> LegendText=<%= s.LegendText %> Argument=<%= s.ArgumentDataMember %>
                                                        Values=<%= String.Join(",", s.ValueDataMembers) %> Summary=<%= s.SummaryFunction %>
                                                        Labels=<%= s.LabelsVisibility %> View=<%= s.View %>/> %>
                        <%= From t In Titles Select <Title Text=<%= t.Text %>/> %>
                    </Chart>
            Dim b = New Text.UTF8Encoding(False).GetBytes(x.ToString())
            stream.Write(b, 0, b.Length)
        End Sub
        Public Sub LoadFromStream(stream As Stream)
            Dim x = XElement.Parse(New StreamReader(stream).ReadToEnd().Trim(ChrW(&HFEFF), ChrW(0)))
            Series.Clear() : Titles.Clear()
            _palette = If(x.@Palette, "Default")
            For Each e In x.<Series>
                Dim s As New Series(e.@Name, [Enum].Parse(GetType(ViewType), If(e.@View, "Bar"))) With {.LegendText = e.@LegendText,
                    .ArgumentDataMember = e.@Argument, .SummaryFunction = e.@Summary, .LabelsVisibility = [Enum].Parse(GetType(Utils.DefaultBoolean), e.@Labels)}
                If e.@Values <> "" Then s.ValueDataMembers.AddRange(e.@Values.Split(","c))
                Series.Add(s)
            Next
            For Each e In x.<Title>
                Titles.Add(New ChartTitle With {.Text = e.@Text})
            Next
        End Sub
        Public Sub SaveToFile(path As String)
            Using s = File.Create(path)
                SaveToStream(s)
            End Using
        End Sub
        Public Sub LoadFromFile(path As String)
            Using s = File.OpenRead(path)
                LoadFromStream(s)
            End Using
        End Sub
#End Region

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

End Namespace
