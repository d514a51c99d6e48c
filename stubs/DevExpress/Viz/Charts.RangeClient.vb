' Stand-in for DevExpress XtraCharts ChartControl as a range control's client: the range control shows the chart's first series and the chosen range of arguments is what the chart shows.
Imports System.Drawing
Imports System.Windows.Forms
Imports DevExpress.XtraEditors

Namespace DevExpress.XtraCharts
    Partial Public Class ChartControl
        Implements IRangeControlClient

        ''' <summary>The first and last argument (by position) the chart shows; Nothing shows all.</summary>
        Private _shown As Tuple(Of Integer, Integer)

        ''' <summary>The series with only the arguments of the chosen range.</summary>
        Private Function ShownPlot() As List(Of Tuple(Of String, ViewType, List(Of KeyValuePair(Of String, Double)), Boolean))
            Dim data = Plot()
            If _shown Is Nothing Then Return data
            Dim keep = Arguments().Skip(_shown.Item1).Take(_shown.Item2 - _shown.Item1 + 1).ToList()
            Return data.Select(Function(d) Tuple.Create(d.Item1, d.Item2, d.Item3.Where(Function(p) keep.Contains(p.Key)).ToList(), d.Item4)).ToList()
        End Function

        ''' <summary>The arguments of the chart in order (those of its first series).</summary>
        Private Function Arguments() As List(Of String)
            Dim data = Plot()
            Return If(data.Count = 0, New List(Of String), data(0).Item3.Select(Function(p) p.Key).ToList())
        End Function

        Private Function Index(pNormalized As Double) As Integer
            Dim n = Arguments().Count
            Return Math.Max(0, Math.Min(n - 1, CInt(Math.Round(pNormalized * Math.Max(0, n - 1)))))
        End Function

        ''' <summary>A value is the argument's text; its normalised place is its position among the arguments.</summary>
        Public Function GetValue(normalizedValue As Double) As Object Implements IRangeControlClient.GetValue
            Dim a = Arguments()
            Return If(a.Count = 0, Nothing, a(Index(normalizedValue)))
        End Function

        Public Function GetNormalizedValue(value As Object) As Double Implements IRangeControlClient.GetNormalizedValue
            Dim a = Arguments()
            Dim i = a.IndexOf(Convert.ToString(value))
            If i < 0 Then Return If(value Is Nothing OrElse a.Count = 0, 0, If(IsNumeric(value), Math.Max(0, Math.Min(1, CDbl(value))), 0))
            Return If(a.Count < 2, 0, i / (a.Count - 1))
        End Function

        Public Function ValueToString(normalizedValue As Double) As String Implements IRangeControlClient.ValueToString
            Return Convert.ToString(GetValue(normalizedValue))
        End Function

        ''' <summary>The chart shows the arguments from the range's minimum to its maximum.</summary>
        Public Sub OnRangeChanged(rangeMinimum As Object, rangeMaximum As Object) Implements IRangeControlClient.OnRangeChanged
            Dim a = Arguments()
            Dim i1 = a.IndexOf(Convert.ToString(rangeMinimum)), i2 = a.IndexOf(Convert.ToString(rangeMaximum))
            _shown = If(i1 < 0 OrElse i2 < 0, Nothing, Tuple.Create(Math.Min(i1, i2), Math.Max(i1, i2)))
            Invalidate()
            RaiseEvent RangeChanged(Me, New RangeControlClientRangeEventArgs)
        End Sub

        ''' <summary>The first series as bars across the range control.</summary>
        Public Sub DrawContent(e As RangeControlPaintEventArgs) Implements IRangeControlClient.DrawContent
            Dim data = Plot()
            If data.Count = 0 OrElse data(0).Item3.Count = 0 Then Return
            Dim pts = data(0).Item3, max = Math.Max(1.0E-300, pts.Max(Function(p) Math.Abs(p.Value)))
            Dim w = Math.Max(1, CInt(e.ContentBounds.Width / pts.Count * 0.5))
            For i = 0 To pts.Count - 1
                Dim h = CInt(Math.Abs(pts(i).Value) / max * (e.ContentBounds.Height - 14))
                Dim x = e.CalcX(If(pts.Count < 2, 0, i / (pts.Count - 1))) - w \ 2
                e.Graphics.FillRectangle(Brushes.SteelBlue, Math.Max(e.ContentBounds.X, x), e.ContentBounds.Bottom - 14 - h, w, h)
                TextRenderer.DrawText(e.Graphics, pts(i).Key, Font, New Rectangle(x - 20, e.ContentBounds.Bottom - 14, w + 40, 14), Color.DimGray, TextFormatFlags.HorizontalCenter)
            Next
        End Sub

        Public Function GetRuler(e As RulerInfoArgs) As List(Of Object) Implements IRangeControlClient.GetRuler
            Return Arguments().Cast(Of Object)().ToList()
        End Function

        Public Function RulerToString(index As Integer) As String Implements IRangeControlClient.RulerToString
            Dim a = Arguments()
            Return If(index >= 0 AndAlso index < a.Count, a(index), String.Empty)
        End Function

        Public Event RangeChanged As ClientRangeChangedEventHandler Implements IRangeControlClient.RangeChanged

        Public Function IsValidType(type As Type) As Boolean Implements IRangeControlClient.IsValidType
            Return True
        End Function
        Public Sub UpdateHotInfo(hitInfo As RangeControlHitInfo) Implements IRangeControlClient.UpdateHotInfo
        End Sub
        Public Sub UpdatePressedInfo(hitInfo As RangeControlHitInfo) Implements IRangeControlClient.UpdatePressedInfo
        End Sub
        Public Sub OnClick(hitInfo As RangeControlHitInfo) Implements IRangeControlClient.OnClick
        End Sub
        Public ReadOnly Property IsValid As Boolean Implements IRangeControlClient.IsValid
            Get
                Return Arguments().Count > 0
            End Get
        End Property
        Public ReadOnly Property InvalidText As String Implements IRangeControlClient.InvalidText
            Get
                Return "No data"
            End Get
        End Property
        Public Function GetOptions() As Object Implements IRangeControlClient.GetOptions
            Return Nothing
        End Function
        Public Function SupportOrientation(orientation As Orientation) As Boolean Implements IRangeControlClient.SupportOrientation
            Return orientation = Orientation.Horizontal
        End Function
        Public Function DrawRuler(e As RangeControlPaintEventArgs) As Boolean Implements IRangeControlClient.DrawRuler
            Return False
        End Function
        Public ReadOnly Property IsCustomRuler As Boolean Implements IRangeControlClient.IsCustomRuler
            Get
                Return False
            End Get
        End Property
        Public ReadOnly Property RulerDelta As Object Implements IRangeControlClient.RulerDelta
            Get
                Return 1
            End Get
        End Property
        Public ReadOnly Property NormalizedRulerDelta As Double Implements IRangeControlClient.NormalizedRulerDelta
            Get
                Return 1.0 / Math.Max(1, Arguments().Count - 1)
            End Get
        End Property
        Public ReadOnly Property RangeBoxTopIndent As Integer Implements IRangeControlClient.RangeBoxTopIndent
            Get
                Return 0
            End Get
        End Property
        Public ReadOnly Property RangeBoxBottomIndent As Integer Implements IRangeControlClient.RangeBoxBottomIndent
            Get
                Return 14
            End Get
        End Property
        Public Sub ValidateRange(info As NormalizedRangeInfo) Implements IRangeControlClient.ValidateRange
        End Sub
        Public Sub OnRangeControlChanged(rangeControl As IRangeControl) Implements IRangeControlClient.OnRangeControlChanged
        End Sub
        Public Sub OnResize() Implements IRangeControlClient.OnResize
        End Sub
        Public Sub Calculate(contentRect As Rectangle) Implements IRangeControlClient.Calculate
        End Sub
        Public Function ValidateScale(newScale As Double) As Double Implements IRangeControlClient.ValidateScale
            Return newScale
        End Function
    End Class
End Namespace
