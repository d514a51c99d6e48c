' Colors map shapes by a numeric shape attribute, and stores the color scale as a list of
' range-stop/color pairs that can be written to and read from "h" XML elements. HeatMapColorizer
' takes a list of HeatPoint (or falls back to a fixed preset), copies it into the base colorizer's
' ColorItems and RangeStops, points the value provider at the display column, and attaches a
' legend. HeatPoint carries one stop and its color, and its ToXml and FromXml are the two ends of
' that XML round trip.
Imports System.Xml
Imports System.Xml.Linq
Imports DevExpress.XtraMap
Imports velvatix.Helper.StrUtilities

Namespace Dashboard
''' <summary>
''' Xml element "h" Rangeshop and Color
''' </summary>
Friend Class HeatMapColorizer
    Inherits ChoroplethColorizer

    Private _displayColumn As String = String.Empty
    Private _header As String = String.Empty
    Private _description As String = String.Empty
    Private _rangeStopsFormat As String = String.Empty
    Private _mapColorTable As List(Of HeatPoint)
    ''' <summary>
    ''' Built lazily: when the field is Nothing, the preset table is created and kept. Because the
    ''' constructor reads through this property, passing Nothing for pColors gives the colorizer the
    ''' preset scale.
    ''' </summary>
    Public ReadOnly Property MapColorTable As List(Of HeatPoint)
        Get
            If _mapColorTable Is Nothing Then
                _mapColorTable = BuildPresetHeatMap()
            End If
            Return _mapColorTable
        End Get

    End Property



    Public Sub New(pColors As List(Of HeatPoint), ByVal pDisplayAttribute As String, ByVal pRangeStopFormate As String, ByVal pHeader As String, Optional Desc As String = "")
        _mapColorTable = pColors
        _header = pHeader
        _description = Desc
        _rangeStopsFormat = pRangeStopFormate
        _displayColumn = pDisplayAttribute

        ColorItems.AddRange(MapColorTable.Select(Function(itm) New ColorizerColorItem(itm.Color)).ToList())
        RangeStops.AddRange(MapColorTable.Select(Function(itm) Convert.ToDouble(itm.RangeStop)).ToList())

        ' Each shape's value is read from its attribute named by pDisplayAttribute, and that value
        ' is placed against the range stops.
        ValueProvider = New ShapeAttributeValueProvider() With {.AttributeName = _displayColumn}
        BuildLegend()
    End Sub

    ''' <summary>
    ''' Replaces any existing legend with a color-list legend that uses the header, description and
    ''' stop number format given to the constructor.
    ''' </summary>
    Private Sub BuildLegend()
        Dim T As New ColorListLegend()
        T.Header = _header
        T.Description = _description
        T.RangeStopsFormat = _rangeStopsFormat
        Me.Legend = T
    End Sub


    Friend Shared Function BuildPresetHeatMap() As List(Of HeatPoint)
        ' Kept as Decimal so the largest stop, 1000 * Million = 1,000,000,000, stays exact before
        ' conversion to Double.
        Dim Million As Decimal = 1000 * 1000
        Dim _mapColorTable As New List(Of HeatPoint)

        ' Ten ascending stops from 0 to one billion. For example, a value of 7,000,000 falls
        ' between the 5 and 10 million stops.
        _mapColorTable.Add(New HeatPoint() With {.RangeStop = 0, .Color = Color.FromArgb(95, 139, 149)})
        _mapColorTable.Add(New HeatPoint() With {.RangeStop = 1 * Million, .Color = Color.FromArgb(121, 150, 137)})
        _mapColorTable.Add(New HeatPoint() With {.RangeStop = 5 * Million, .Color = Color.FromArgb(162, 168, 117)})
        _mapColorTable.Add(New HeatPoint() With {.RangeStop = 10 * Million, .Color = Color.FromArgb(206, 187, 95)})
        _mapColorTable.Add(New HeatPoint() With {.RangeStop = 18 * Million, .Color = Color.FromArgb(242, 203, 78)})
        _mapColorTable.Add(New HeatPoint() With {.RangeStop = 28 * Million, .Color = Color.FromArgb(241, 193, 73)})
        _mapColorTable.Add(New HeatPoint() With {.RangeStop = 44 * Million, .Color = Color.FromArgb(229, 168, 77)})
        _mapColorTable.Add(New HeatPoint() With {.RangeStop = 82 * Million, .Color = Color.FromArgb(214, 134, 78)})
        _mapColorTable.Add(New HeatPoint() With {.RangeStop = 185 * Million, .Color = Color.FromArgb(197, 100, 80)})
        _mapColorTable.Add(New HeatPoint() With {.RangeStop = 1000 * Million, .Color = Color.FromArgb(186, 77, 81)})
        Return _mapColorTable

    End Function



End Class

Public Class HeatPoint
    Public Property RangeStop As Decimal
    Public Property Color As Color

    Friend Function ToXml() As System.Xml.Linq.XElement
        ' ColorTranslator.ToHtml writes the color as an HTML color string, and FromXml reads it
        ' back with ColorTranslator.FromHtml.
        Dim ele As XElement = <h RangeStop=<%= RangeStop %> Color=<%= ColorTranslator.ToHtml(Color) %>/> '#FFAACC -> Color
        Return ele
    End Function

    ''' <summary>
    ''' Reads the attributes written by ToXml. A missing RangeStop or Color attribute is passed on
    ''' with a default of 0 or an empty string.
    ''' </summary>
    Friend Shared Function FromXml(ele As System.Xml.Linq.XElement) As HeatPoint
        Dim c As New HeatPoint()
        c.RangeStop = Nz(ele.@RangeStop, 0)
        c.Color = ColorTranslator.FromHtml(Nz(ele.@Color, String.Empty))
        Return c
    End Function

End Class

End Namespace
