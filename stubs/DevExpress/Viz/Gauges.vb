' Stand-in for DevExpress.XtraGauges: a GaugeControl draws its circular (arc and needle), linear (bar) and digital (text)
' gauges with their scale value, coloured ranges and value text; layouts are XML.
Imports System.ComponentModel
Imports System.IO
Imports DevExpress.XtraGauges.Core.Model

Namespace DevExpress.XtraGauges.Core.Model
    Public Class ScaleRange
        Public Property StartValue As Single
        Public Property EndValue As Single
        Public Property Color As Color = Color.LightGray
    End Class

    ''' <summary>A scale from MinValue to MaxValue showing Value, with coloured ranges.</summary>
    Public Class ScaleBase
        Friend Owner As Control
        Private _value As Single
        Public Property MinValue As Single
        Public Property MaxValue As Single = 100
        Public ReadOnly Property Ranges As New List(Of ScaleRange)
        Public Property Value As Single
            Get
                Return _value
            End Get
            Set(v As Single)
                _value = v
                Owner?.Invalidate()
            End Set
        End Property
        Friend Function Ratio(v As Single) As Single
            Return If(MaxValue = MinValue, 0, Math.Max(0, Math.Min(1, (v - MinValue) / (MaxValue - MinValue))))
        End Function
    End Class
End Namespace

Namespace DevExpress.XtraGauges.Base
    Public MustInherit Class BaseGauge
        Friend Owner As Control
        Public Property Name As String = ""
        Friend MustOverride Sub Draw(g As Graphics, r As Rectangle, f As Font)
        Friend MustOverride ReadOnly Property Scale As ScaleBase
        ''' <summary>Adds the one scale that a new gauge shows.</summary>
        Public Overridable Sub AddDefaultElements()
        End Sub
    End Class
End Namespace

Namespace DevExpress.XtraGauges.Win.Gauges.Circular
    Public Class ArcScaleComponent
        Inherits ScaleBase
    End Class
    Partial Public Class CircularGauge
        Inherits Base.BaseGauge
        Public ReadOnly Property Scales As New List(Of ArcScaleComponent)
        ''' <summary>
        ''' Adds just one scale with no ranges. DevExpress's AddDefaultElements also adds the
        ''' background layer, needle and other gauge elements.
        ''' </summary>
        Public Overrides Sub AddDefaultElements()
            If Scales.Count = 0 Then Scales.Add(New ArcScaleComponent With {.Owner = Owner})
        End Sub
        Friend Overrides ReadOnly Property Scale As ScaleBase
            Get
                Return Scales.FirstOrDefault()
            End Get
        End Property
        Friend Overrides Sub Draw(g As Graphics, r As Rectangle, f As Font)
            Dim s = Scale
            If s Is Nothing Then Return
            Dim d = Math.Min(r.Width, r.Height * 2) - 20, box As New Rectangle(r.X + (r.Width - d) \ 2, r.Y + 10, d, d)
            If d <= 0 Then Return
            Using p As New Pen(Color.Gainsboro, 14)
                g.DrawArc(p, box, 180, 180)
            End Using
            For Each rg In s.Ranges
                Using p As New Pen(rg.Color, 14)
                    g.DrawArc(p, box, 180 + 180 * s.Ratio(rg.StartValue), 180 * (s.Ratio(rg.EndValue) - s.Ratio(rg.StartValue)))
                End Using
            Next
            Dim c As New PointF(box.X + d / 2.0F, box.Y + d / 2.0F), a = Math.PI * (1 + s.Ratio(s.Value))
            Using p As New Pen(Color.DarkRed, 3)
                g.DrawLine(p, c, New PointF(CSng(c.X + Math.Cos(a) * d / 2.3), CSng(c.Y + Math.Sin(a) * d / 2.3)))
            End Using
            g.DrawString(s.Value.ToString("#,##0.##"), f, Brushes.Black, c.X - g.MeasureString(s.Value.ToString("#,##0.##"), f).Width / 2, c.Y + 4)
        End Sub
    End Class
End Namespace

Namespace DevExpress.XtraGauges.Win.Gauges.Linear
    Public Class LinearScaleComponent
        Inherits ScaleBase
    End Class
    Partial Public Class LinearGauge
        Inherits Base.BaseGauge
        Public ReadOnly Property Scales As New List(Of LinearScaleComponent)
        Public Overrides Sub AddDefaultElements()
            If Scales.Count = 0 Then Scales.Add(New LinearScaleComponent With {.Owner = Owner})
        End Sub
        Friend Overrides ReadOnly Property Scale As ScaleBase
            Get
                Return Scales.FirstOrDefault()
            End Get
        End Property
        Friend Overrides Sub Draw(g As Graphics, r As Rectangle, f As Font)
            Dim s = Scale
            If s Is Nothing Then Return
            Dim bar As New RectangleF(r.X + 10, r.Y + r.Height / 2.0F - 10, r.Width - 20, 20)
            g.FillRectangle(Brushes.Gainsboro, bar)
            For Each rg In s.Ranges
                Using b As New SolidBrush(rg.Color)
                    g.FillRectangle(b, bar.X + bar.Width * s.Ratio(rg.StartValue), bar.Bottom + 2, bar.Width * (s.Ratio(rg.EndValue) - s.Ratio(rg.StartValue)), 6)
                End Using
            Next
            g.FillRectangle(Brushes.SteelBlue, bar.X, bar.Y, bar.Width * s.Ratio(s.Value), bar.Height)
            g.DrawString(s.Value.ToString("#,##0.##"), f, Brushes.Black, bar.X, bar.Y - 18)
        End Sub
    End Class
End Namespace

Namespace DevExpress.XtraGauges.Win.Gauges.Digital
    Partial Public Class DigitalGauge
        Inherits Base.BaseGauge
        Private _text As String = ""
        Public Property DigitCount As Integer = 5
        Public Property Text As String
            Get
                Return _text
            End Get
            Set(value As String)
                _text = If(value, "")
                Owner?.Invalidate()
            End Set
        End Property
        Friend Overrides ReadOnly Property Scale As ScaleBase
            Get
                Return Nothing
            End Get
        End Property
        Friend Overrides Sub Draw(g As Graphics, r As Rectangle, f As Font)
            g.FillRectangle(Brushes.Black, r)
            ' DigitCount only sizes the font here. The whole text is drawn in a plain monospace
            ' font, whereas DevExpress draws the value as segment-style digits.
            Using big As New Font(FontFamily.GenericMonospace, CSng(Math.Max(8, Math.Min(r.Height * 0.5F, r.Width / Math.Max(DigitCount, _text.Length + 1) * 1.3F))), FontStyle.Bold)
                Dim sz = g.MeasureString(_text, big)
                g.DrawString(_text, big, Brushes.Lime, r.X + (r.Width - sz.Width) / 2, r.Y + (r.Height - sz.Height) / 2)
            End Using
        End Sub
    End Class
End Namespace

Namespace DevExpress.XtraGauges.Win

    ''' <summary>Draws its gauges side by side.</summary>
    Partial Public Class GaugeControl
        Inherits Control
        Implements ISupportInitialize

        Public Sub New()
            DoubleBuffered = True
            BackColor = Color.White
        End Sub
        Public ReadOnly Property Gauges As New List(Of Base.BaseGauge)
        Public Property BorderStyle As XtraEditors.Controls.BorderStyles

        Private Function AddGauge(Of T As Base.BaseGauge)(g As T) As T
            g.Owner = Me
            g.AddDefaultElements()
            Gauges.Add(g)
            Invalidate()
            Return g
        End Function
        Public Function AddCircularGauge() As Gauges.Circular.CircularGauge
            Return AddGauge(New Gauges.Circular.CircularGauge)
        End Function
        Public Function AddLinearGauge() As Gauges.Linear.LinearGauge
            Return AddGauge(New Gauges.Linear.LinearGauge)
        End Function
        Public Function AddDigitalGauge() As Gauges.Digital.DigitalGauge
            Return AddGauge(New Gauges.Digital.DigitalGauge)
        End Function

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            e.Graphics.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
            For i = 0 To Gauges.Count - 1
                Dim w = Width \ Gauges.Count
                Gauges(i).Draw(e.Graphics, New Rectangle(i * w, 0, w, Height), Font)
            Next
        End Sub

#Region "Layout"
        Private Function LayoutXml() As XElement
            Return New XElement("Gauges", From g In Gauges Select New XElement("Gauge", New XAttribute("Type", g.GetType().Name), New XAttribute("Name", g.Name),
                New XAttribute("Text", If(TryCast(g, Gauges.Digital.DigitalGauge)?.Text, "")),
                If(g.Scale Is Nothing, Nothing, New XElement("Scale", New XAttribute("Min", g.Scale.MinValue), New XAttribute("Max", g.Scale.MaxValue), New XAttribute("Value", g.Scale.Value),
                    From rg In g.Scale.Ranges Select New XElement("Range", New XAttribute("Start", rg.StartValue), New XAttribute("End", rg.EndValue), New XAttribute("Color", ColorTranslator.ToHtml(rg.Color)))))))
        End Function
        Private Sub ApplyLayout(x As XElement)
            Gauges.Clear()
            For Each e In x.<Gauge>
                Dim g As Base.BaseGauge = If(e.@Type = "LinearGauge", AddLinearGauge(), If(e.@Type = "DigitalGauge", CType(AddDigitalGauge(), Base.BaseGauge), AddCircularGauge()))
                g.Name = e.@Name
                If TypeOf g Is Gauges.Digital.DigitalGauge Then CType(g, Gauges.Digital.DigitalGauge).Text = e.@Text
                Dim s = e.<Scale>.FirstOrDefault()
                If s Is Nothing OrElse g.Scale Is Nothing Then Continue For
                g.Scale.MinValue = CSng(s.@Min) : g.Scale.MaxValue = CSng(s.@Max) : g.Scale.Value = CSng(s.@Value)
                g.Scale.Ranges.AddRange(From r In s.<Range> Select New ScaleRange With {.StartValue = CSng(r.@Start), .EndValue = CSng(r.@End), .Color = ColorTranslator.FromHtml(r.@Color)})
            Next
            Invalidate()
        End Sub
        ''' <summary>Writes the gauges, their scales and ranges as XML.</summary>
        Public Sub SaveLayoutToStream(stream As Stream)
            Dim b = New Text.UTF8Encoding(False).GetBytes(LayoutXml().ToString())
            stream.Write(b, 0, b.Length)
        End Sub
        Public Sub RestoreLayoutFromStream(stream As Stream)
            ApplyLayout(XElement.Parse(New StreamReader(stream).ReadToEnd().Trim(ChrW(&HFEFF), ChrW(0))))
        End Sub
        Public Sub SaveLayoutToXml(path As String)
            LayoutXml().Save(path)
        End Sub
        Public Sub RestoreLayoutFromXml(path As String)
            ApplyLayout(XElement.Load(path))
        End Sub
#End Region

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

End Namespace
