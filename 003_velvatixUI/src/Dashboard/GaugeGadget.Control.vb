Imports DevExpress.XtraGauges.Core.Model
Imports DevExpress.XtraGauges.Win

Namespace Dashboard

    ''' <summary>
    ''' A gadget showing one number of its display range (the first numeric cell) on a gauge: circular, linear or
    ''' digital (_gaugeType), from _minValue to _maxValue, with low/mid/high coloured ranges.
    ''' </summary>
    Public Class GaugeGadget
        Inherits UCGadget

        ''' <summary>
        ''' The gauge is rebuilt on each ShowValue and placed inside the gadget's root panel by the
        ''' constructor.
        ''' </summary>
        Friend WithEvents GaugeControl1 As New GaugeControl With {.Dock = DockStyle.Fill}
        Friend _gaugeType As String = "CircularGauge"
        Friend _minValue As Decimal = 0
        ''' <summary>
        ''' The defaults give a 0 to 100 scale split at 30 and 70. The code never checks the bands
        ''' against each other or against the scale.
        ''' </summary>
        Friend _maxValue As Decimal = 100
        Friend _lowStartValue As Decimal = 0
        Friend _lowEndValue As Decimal = 30
        Friend _midStartValue As Decimal = 30
        Friend _midEndValue As Decimal = 70
        Friend _highStartValue As Decimal = 70
        Friend _highEndValue As Decimal = 100

        Sub New(ByVal id As String)
            MyBase.New(id)
            GadgetRootPanel.Controls.Add(GaugeControl1)
        End Sub

        Public Overrides Sub LoadGadget()
            Try
                ' Settings are read only on the first load. They must come before ShowValue, which
                ' uses _gaugeType, the bounds, the bands and the display range they set.
                If _settings Is Nothing Then Call ReadGadgetSettingFromRFMSC(GadgetID)
                _xls = Nothing
                ' Any failure while loading or showing is logged and sent as a message, so it does
                ' not propagate to the caller.
                ShowValue()
            Catch ex As Exception
                TextLogger.Log(ex)
                SendMsg(ex)
            End Try
        End Sub

        Public Overrides Sub RefreshGadget()
            Try
                _xls = Nothing
                ' The base refresh runs after _xls is cleared and before the value is read again.
                MyBase.RefreshGadget()
                ShowValue()
            Catch ex As Exception
                TextLogger.Log(ex)
                SendMsg(ex)
            End Try
        End Sub

        ''' <summary>Builds the gauge of the chosen type and sets its value from the display range.</summary>
        Private Sub ShowValue()
            Dim value As Decimal = 0
            ' DataRange gives the display range, or the query id when no display range is set.
            Dim dt = ReadData(Me.DataRange, False)
            If dt IsNot Nothing Then
                For Each r As DataRow In dt.Rows
                    For Each v In r.ItemArray
                        ' The scan goes row by row, left to right, and the GoTo leaves both loops
                        ' at the first numeric cell. For example, a row ("Total", "42") gives 42.
                        ' With no numeric cell, or no table at all, the value stays 0.
                        If IsNumeric(v) Then value = CDec(v) : GoTo found
                    Next
                Next
            End If
found:
            ' Clearing first stops repeated refreshes from stacking gauges on top of each other.
            GaugeControl1.Gauges.Clear()
            Dim scale As ScaleBase = Nothing
            ' The type names are those GaugeTypeConverter offers (CircularGauge, LinearGauge, DigitalGauge).
            Select Case True
                Case _gaugeType.StartsWith("Digital", StringComparison.OrdinalIgnoreCase)
                    ' The digital gauge only shows the number as text. scale stays Nothing, so the
                    ' bounds and bands below are skipped for it.
                    GaugeControl1.AddDigitalGauge().Text = value.ToString()
                Case _gaugeType.StartsWith("Linear", StringComparison.OrdinalIgnoreCase)
                    Dim g = GaugeControl1.AddLinearGauge()
                    If g.Scales.Count > 0 Then scale = g.Scales(0)
                Case Else
                    Dim g = GaugeControl1.AddCircularGauge()
                    If g.Scales.Count > 0 Then scale = g.Scales(0)
            End Select
            If scale IsNot Nothing Then
                scale.MinValue = _minValue
                scale.MaxValue = _maxValue
                ' The ranges are cleared so the scale shows exactly the three bands, low in red,
                ' mid in gold and high in green.
                scale.Ranges.Clear()
                scale.Ranges.Add(New ScaleRange With {.StartValue = _lowStartValue, .EndValue = _lowEndValue, .Color = Color.IndianRed})
                scale.Ranges.Add(New ScaleRange With {.StartValue = _midStartValue, .EndValue = _midEndValue, .Color = Color.Gold})
                scale.Ranges.Add(New ScaleRange With {.StartValue = _highStartValue, .EndValue = _highEndValue, .Color = Color.SeaGreen})
                scale.Value = value
            End If
            GaugeControl1.Invalidate()
        End Sub

        Protected Overrides Function SaveSettingsToXML() As XElement
            Dim xEl = MyBase.SaveSettingsToXML()
            ' SetElementValue replaces an existing element of the same name, so saving again does
            ' not duplicate any setting.
            xEl.SetElementValue("_gaugeType", _gaugeType)
            For Each kv In Values()
                xEl.SetElementValue(kv.Key, kv.Value)
            Next
            Return xEl
        End Function

        Protected Overrides Sub RestoreSettingFromXML(ByVal xmlStr As String)
            MyBase.RestoreSettingFromXML(xmlStr)
            ' The descendant lookup takes the first _gaugeType element anywhere in the settings.
            ' Nz falls back to the circular gauge when it is missing.
            _gaugeType = StrUtilities.Nz(_settings...<_gaugeType>.Value, "CircularGauge")
            ' The values are written as invariant text, so they are read back the same way.
            Dim v As Decimal
            ' A missing or unparsable element keeps the field's current value. For example,
            ' "<_maxValue>250.5</_maxValue>" gives 250.5 whatever the UI culture is.
            Dim read = Function(n As String, d As Decimal) If(Decimal.TryParse(_settings.Descendants(n).FirstOrDefault()?.Value, Globalization.NumberStyles.Number, Globalization.CultureInfo.InvariantCulture, v), v, d)
            _minValue = read("_minValue", _minValue) : _maxValue = read("_maxValue", _maxValue)
            _lowStartValue = read("_lowStartValue", _lowStartValue) : _lowEndValue = read("_lowEndValue", _lowEndValue)
            _midStartValue = read("_midStartValue", _midStartValue) : _midEndValue = read("_midEndValue", _midEndValue)
            _highStartValue = read("_highStartValue", _highStartValue) : _highEndValue = read("_highEndValue", _highEndValue)
        End Sub

        ''' <summary>
        ''' The save side uses these keys as element names, but restore lists the same eight names
        ''' separately. A new numeric setting has to be added in both places.
        ''' </summary>
        Private Function Values() As Dictionary(Of String, Decimal)
            Return New Dictionary(Of String, Decimal) From {{"_minValue", _minValue}, {"_maxValue", _maxValue}, {"_lowStartValue", _lowStartValue},
                {"_lowEndValue", _lowEndValue}, {"_midStartValue", _midStartValue}, {"_midEndValue", _midEndValue},
                {"_highStartValue", _highStartValue}, {"_highEndValue", _highEndValue}}
        End Function
    End Class

End Namespace
