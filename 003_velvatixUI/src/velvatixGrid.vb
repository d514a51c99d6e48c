' Supplies property-grid dropdown lists and a range-control data client for dashboard gadgets and
' editor layout items. Each StringConverter here returns True from GetStandardValuesSupported and
' False from GetStandardValuesExclusive. The grid therefore shows the list as suggestions and
' still accepts typed text. All but the gauge converter build their list on each call from the
' object in context.Instance. CustomRangeClient takes a string-to-decimal dictionary and keeps it
' both as a keyed map for labels and as a Decimal array. It maps the range control's normalized
' 0..1 positions onto whole indices from 0 to BarCount, and it paints the values by rendering a
' SparklineEdit into a bitmap.
Imports velvatix.UI.Helper
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.Utils.Serializing.Helpers
Imports DevExpress.XtraGrid.Columns
Imports System.ComponentModel
Imports System.Xml.Serialization
Imports System.Linq.Expressions
Imports System.Runtime.CompilerServices
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraEditors.Filtering.Templates
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraLayout.Customization
Imports DevExpress.XtraEditors.Filtering
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.Sparkline
Imports velvatix.UI.Forms
Imports velvatix.UI.Extensions

Imports Csla

Public Class PalleteNameNameConverter
    Inherits StringConverter
    ' We handle all GetStandardValues requests, so we return true here.
    Public Overrides Function GetStandardValuesSupported(ByVal context As ITypeDescriptorContext) As Boolean
        Return True
    End Function
    Public Overrides Function GetStandardValuesExclusive(ByVal context As ITypeDescriptorContext) As Boolean
        ' Returning False lets the property grid accept a value typed by hand that is not in the
        ' offered list.
        Return False
    End Function
    ' Obtain the collection of standard values.
    Public Overrides Function GetStandardValues(ByVal context As ITypeDescriptorContext) As TypeConverter.StandardValuesCollection
        ' The instance is expected to be a ChartGadgetLayoutItemProperties; the names come from
        ' the PaletteRepository of the chart control behind its gadget.
        Dim cc = TryCast(context.Instance, Dashboard.ChartGadgetLayoutItemProperties)
        Dim g = cc.GadgetLayoutItem.GetGadget()
        Dim ctr = g.ChartControl1
        Dim list = ctr.PaletteRepository.PaletteNames
        Return New TypeConverter.StandardValuesCollection(list)

    End Function
End Class

Public Class PivotGadgetIDConverter
    Inherits StringConverter
    ' We handle all GetStandardValues requests, so we return true here.
    Public Overrides Function GetStandardValuesSupported(ByVal context As ITypeDescriptorContext) As Boolean
        Return True
    End Function
    Public Overrides Function GetStandardValuesExclusive(ByVal context As ITypeDescriptorContext) As Boolean
        Return False
    End Function
    ' Obtain the collection of standard values.
    Public Overrides Function GetStandardValues(ByVal context As ITypeDescriptorContext) As TypeConverter.StandardValuesCollection
        ' If the instance is not a ChartGadgetLayoutItemProperties, or its gadget has no
        ' dashboard, the code falls through to the empty list below.
        Dim sv = TryCast(context.Instance, Dashboard.ChartGadgetLayoutItemProperties)
        If Not sv Is Nothing Then
            Dim d = sv.GadgetLayoutItem.GetGadget.MyDashboard
            If Not d Is Nothing Then
                ' Offers the dashboard's GetMyPivotGadgets entries, copied to an array.
                Return New TypeConverter.StandardValuesCollection(d.GetMyPivotGadgets.ToArray)
            End If

        End If
        Dim list1 = New String() {}
        Return New TypeConverter.StandardValuesCollection(list1)

    End Function
End Class
Public Class ChartGadgetIDConverter
    Inherits StringConverter
    ' We handle all GetStandardValues requests, so we return true here.
    Public Overrides Function GetStandardValuesSupported(ByVal context As ITypeDescriptorContext) As Boolean
        Return True
    End Function
    Public Overrides Function GetStandardValuesExclusive(ByVal context As ITypeDescriptorContext) As Boolean
        Return False
    End Function
    ' Obtain the collection of standard values.
    Public Overrides Function GetStandardValues(ByVal context As ITypeDescriptorContext) As TypeConverter.StandardValuesCollection
        ' Has the same shape as PivotGadgetIDConverter, but it expects a
        ' RangeControlGadgetLayoutItemProperties instance and lists the dashboard's
        ' GetMyChartsGadgets entries.
        Dim sv = TryCast(context.Instance, Dashboard.RangeControlGadgetLayoutItemProperties)
        If Not sv Is Nothing Then
            Dim d = sv.GadgetLayoutItem.GetGadget.MyDashboard
            If Not d Is Nothing Then
                Return New TypeConverter.StandardValuesCollection(d.GetMyChartsGadgets.ToArray)
            End If

        End If
        Dim list1 = New String() {}
        Return New TypeConverter.StandardValuesCollection(list1)

    End Function
End Class
Public Class GaugeTypeConverter
    Inherits StringConverter
    ' We handle all GetStandardValues requests, so we return true here.
    Public Overrides Function GetStandardValuesSupported(ByVal context As ITypeDescriptorContext) As Boolean
        Return True
    End Function
    Public Overrides Function GetStandardValuesExclusive(ByVal context As ITypeDescriptorContext) As Boolean
        Return False
    End Function
    ' Obtain the collection of standard values.
    Public Overrides Function GetStandardValues(ByVal context As ITypeDescriptorContext) As TypeConverter.StandardValuesCollection
        ' A fixed list that does not depend on the context.
        Dim list = {"CircularGauge", "LinearGauge", "DigitalGauge"}
        Return New TypeConverter.StandardValuesCollection(list)

    End Function
End Class
'This converter is used to display a list of all column names in the treelist/grid behind the Grid object.
Public Class ColumnNameNameConverter_For_velvatixTreeList
    Inherits StringConverter
    ' We handle all GetStandardValues requests, so we return true here.
    Public Overrides Function GetStandardValuesSupported(ByVal context As ITypeDescriptorContext) As Boolean
        Return True
    End Function
    Public Overrides Function GetStandardValuesExclusive(ByVal context As ITypeDescriptorContext) As Boolean
        Return False
    End Function
    ' Obtain the collection of standard values.
    Public Overrides Function GetStandardValues(ByVal context As ITypeDescriptorContext) As TypeConverter.StandardValuesCollection
        Dim li = TryCast(context.Instance, velvatixTreeListLayoutItemProperties)
        ' The tree list's data source is reached through the editor of the layout item.
        Dim item = li.LayoutItem.GetEditor()

        ' Only a DataTable source yields names; any other source type, or no source, gives an
        ' empty list.
        If Not item.TreeList1.DataSource Is Nothing And TypeOf item.TreeList1.DataSource Is DataTable Then
            Dim dt = CType(item.TreeList1.DataSource, DataTable)
            ' Names follow the order of the table's Columns collection, and Distinct drops any
            ' repeated name.
            Dim list = From col In dt.Columns Select CType(col, DataColumn).ColumnName Distinct
            Return New TypeConverter.StandardValuesCollection(list.ToArray)
        Else
            Dim emptylist() As String = New String() {}
            Return New TypeConverter.StandardValuesCollection(emptylist)
        End If
    End Function
End Class
'This converter is used to display a list of all column names in the treelist/grid behind the Grid object.
Public Class ColumnNameNameConverter_For_velvatixGrid
    Inherits StringConverter
    ' We handle all GetStandardValues requests, so we return true here.
    Public Overrides Function GetStandardValuesSupported(ByVal context As ITypeDescriptorContext) As Boolean
        Return True
    End Function
    Public Overrides Function GetStandardValuesExclusive(ByVal context As ITypeDescriptorContext) As Boolean
        Return False
    End Function
    ' Obtain the collection of standard values.
    Public Overrides Function GetStandardValues(ByVal context As ITypeDescriptorContext) As TypeConverter.StandardValuesCollection
        Dim sgrid = TryCast(context.Instance, velvatixGridLayoutItemProperties)
        Dim view = sgrid.GridView

        ' A DataTable source is checked first, then a DataView; list-based or other sources fall
        ' to the empty result.
        If Not view.DataSource Is Nothing And TypeOf view.DataSource Is DataTable Then
            Dim dt = CType(view.DataSource, DataTable)
            Dim list = From col In dt.Columns Select CType(col, DataColumn).ColumnName Distinct
            Return New TypeConverter.StandardValuesCollection(list.ToArray)
        ElseIf Not view.DataSource Is Nothing And TypeOf view.DataSource Is DataView Then
            ' For a DataView the names come from its underlying Table, so every column of that
            ' table is listed.
            Dim dt = CType(view.DataSource, DataView).Table
            Dim list = From col In dt.Columns Select CType(col, DataColumn).ColumnName Distinct
            Return New TypeConverter.StandardValuesCollection(list.ToArray)
        Else
            Dim emptylist() As String = New String() {}
            Return New TypeConverter.StandardValuesCollection(emptylist)
        End If

    End Function
End Class
Public Class velvatixEditorNamesConverter
    Inherits StringConverter
    ' We handle all GetStandardValues requests, so we return true here.
    Public Overrides Function GetStandardValuesSupported(ByVal context As ITypeDescriptorContext) As Boolean
        Return True
    End Function
    Public Overrides Function GetStandardValuesExclusive(ByVal context As ITypeDescriptorContext) As Boolean
        Return False
    End Function
    ' Obtain the collection of standard values.
    Public Overrides Function GetStandardValues(ByVal context As ITypeDescriptorContext) As TypeConverter.StandardValuesCollection
        Dim sgrid = TryCast(context.Instance, SlookupLayoutItemProperties)
        Dim view = sgrid.Slookup()

        ' Both Owner and Owner.Parent must be set before the parent chain is searched; a lookup
        ' not yet placed in a container gets the empty list.
        If (Not view.Owner Is Nothing AndAlso Not view.Owner.Parent Is Nothing) Then
            ' GetParent, from the Extensions module, looks up the parent chain for the UserForm
            ' that holds the lookup; when none is found, the empty list is returned.
            Dim form = view.Owner.Parent.GetParent(Of UserForm)

            If Not form Is Nothing Then
                Dim ctrls = form.GetMyEditors

                ' Only velvatixButtonEdit and velvatixCombo editors are offered; other editors on
                ' the form are left out.
                Dim list = From editor In ctrls.Values Where TypeOf editor Is velvatixButtonEdit OrElse TypeOf editor Is velvatixCombo Select editor.GetValueID


                ' Each entry is the value ID reported by that editor's GetValueID.
                Return New TypeConverter.StandardValuesCollection(list.ToArray)
            End If

        End If
        Dim emptylist() As String = New String() {}
        Return New TypeConverter.StandardValuesCollection(emptylist)

    End Function
End Class

''' <summary>
''' Feeds a range control from a Dictionary(Of String, Decimal): the keys become labels and the
''' values are plotted as a sparkline.
''' </summary>
Public Class CustomRangeClient
    Implements IRangeControlClient

    ''' <summary>
    ''' With a delta of 1, every index is a step, so Update's loop adds 0 through Count-1 and
    ''' RulerDelta reports 1.
    ''' </summary>
    Private Const rulerDeltaConst As Integer = 1
    ''' <summary>
    ''' These Friend drawing settings are read by DrawGraph on every paint; _opacity goes through
    ''' CByte, so it must convert to a number from 0 to 255.
    ''' </summary>
    Friend _color As Color = Color.DarkOrange
    Friend _rangeStyle As SparklineStype = SparklineStype.Area
    Friend _opacity As Object = 50
    ''' <summary>
    ''' Holds the values in the dictionary's enumeration order, so index i matches the i-th key in
    ''' _data.
    ''' </summary>
    Private data_Renamed() As Decimal
    Private _data As Dictionary(Of String, Decimal)
    Private events_Renamed As EventHandlerList
    Private ruler As List(Of Object)
    ''' <summary>
    ''' A shared key under which RangeChanged handlers are stored in the EventHandlerList.
    ''' </summary>
    Private Shared ReadOnly rangeChangedCore As New Object()

    Public Sub New(ByVal pData As Dictionary(Of String, Decimal))
        Update(pData)
    End Sub

    ''' <summary>
    ''' Replaces all data. pData must really be a Dictionary(Of String, Decimal), or CType throws
    ''' InvalidCastException. _data keeps the caller's dictionary reference, so later edits to it
    ''' change labels but not Data until Update runs again.
    ''' </summary>
    Public Sub Update(ByVal pData As IDictionary(Of String, Decimal))
        _data = CType(pData, Dictionary(Of String, Decimal))
        InitData(CType(pData, Dictionary(Of String, Decimal)))
        ruler = New List(Of Object)()
        Dim i As Integer = 0
        ' This is integer division by rulerDeltaConst; with five entries, 5 \ 1 = 5, which gives
        ' ruler entries 0 to 4.
        Do While i < pData.Count \ rulerDeltaConst
            ruler.Add(i)
            i += 1
        Loop
    End Sub

    Private Sub InitData(ByVal pData As Dictionary(Of String, Decimal))
        ' An upper bound of Count-1 creates exactly Count elements; an empty dictionary gives an
        ' empty array.
        Data = New Decimal(pData.Count - 1) {}
        Dim values = pData.Values
        For i As Integer = 0 To Data.Length - 1
            ' ElementAtOrDefault walks Values for each i, so the array order matches the
            ' dictionary's own order.
            Data(i) = values.ElementAtOrDefault(i)
        Next i
    End Sub

    Public Property Data() As Decimal()
        Get
            Return data_Renamed
        End Get
        Private Set(ByVal value As Decimal())
            data_Renamed = value
        End Set
    End Property

    ''' <summary>
    ''' The list is created on first use, so an instance with no subscribers never allocates one.
    ''' </summary>
    Protected ReadOnly Property Events() As EventHandlerList
        Get
            If events_Renamed Is Nothing Then
                events_Renamed = New EventHandlerList()
            End If
            Return events_Renamed
        End Get
    End Property

    Protected Sub RaiseRangeChanged()
        ' The handler is looked up under rangeChangedCore, where the RangeChanged AddHandler block
        ' stores it; with no subscribers, nothing is raised.
        Dim handler As ClientRangeChangedEventHandler = TryCast(Events(rangeChangedCore), ClientRangeChangedEventHandler)
        If handler IsNot Nothing Then
            Dim e = New RangeControlClientRangeEventArgs()
            ' The event args carry a new RangeControlRange whose bounds are not set here.
            e.Range = New RangeControlRange()
            handler(Me, e)
        End If
    End Sub

    Private Function IsValidType(ByVal type As Type) As Boolean Implements IRangeControlClient.IsValidType
        Return True
    End Function

    Private Sub UpdateHotInfo(ByVal hitInfo As RangeControlHitInfo) Implements IRangeControlClient.UpdateHotInfo
    End Sub

    Private Sub UpdatePressedInfo(ByVal hitInfo As RangeControlHitInfo) Implements IRangeControlClient.UpdatePressedInfo
    End Sub

    Private Sub OnClick(ByVal hitInfo As RangeControlHitInfo) Implements IRangeControlClient.OnClick
    End Sub

    Private ReadOnly Property IsValid() As Boolean Implements IRangeControlClient.IsValid
        Get
            Return True
        End Get
    End Property

    Private ReadOnly Property InvalidText() As String Implements IRangeControlClient.InvalidText
        Get
            Return "i n v a l i d"
        End Get
    End Property

    ''' <summary>
    ''' The client serves as its own options object.
    ''' </summary>
    Private Function GetOptions() As Object Implements IRangeControlClient.GetOptions
        Return Me
    End Function

    ''' <summary>
    ''' Subscriptions go into the lazily created Events list; the RaiseEvent block is empty, so
    ''' RaiseRangeChanged is the route that invokes handlers.
    ''' </summary>
    Private Custom Event RangeChanged As ClientRangeChangedEventHandler Implements IRangeControlClient.RangeChanged
        AddHandler(ByVal value As ClientRangeChangedEventHandler)
            Events.AddHandler(rangeChangedCore, value)
        End AddHandler
        RemoveHandler(ByVal value As ClientRangeChangedEventHandler)
            Events.RemoveHandler(rangeChangedCore, value)
        End RemoveHandler
        RaiseEvent(ByVal sender As Object, ByVal e As System.EventArgs)
        End RaiseEvent
    End Event

    Private Sub OnRangeChanged(ByVal rangeMinimum As Object, ByVal rangeMaximum As Object) Implements IRangeControlClient.OnRangeChanged
    End Sub

    ''' <summary>
    ''' Only a horizontal range control is accepted.
    ''' </summary>
    Private Function SupportOrientation(ByVal orientationValue As Orientation) As Boolean Implements IRangeControlClient.SupportOrientation
        Return orientationValue <> Orientation.Vertical
    End Function

    Private Function DrawRuler(ByVal e As RangeControlPaintEventArgs) As Boolean Implements IRangeControlClient.DrawRuler
        Return False
    End Function

    Private ReadOnly Property IsCustomRuler() As Boolean Implements IRangeControlClient.IsCustomRuler
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Ruler labels are dictionary keys looked up by position; an index past the last key returns
    ''' Nothing.
    ''' </summary>
    Public Function RulerToString(ByVal index As Integer) As String Implements IRangeControlClient.RulerToString
        Return _data.Keys.ElementAtOrDefault(index)
    End Function

    Private Function GetRuler(ByVal e As RulerInfoArgs) As List(Of Object) Implements IRangeControlClient.GetRuler
        Return Nothing
    End Function

    Private ReadOnly Property RulerDelta() As Object Implements IRangeControlClient.RulerDelta
        Get
            Return rulerDeltaConst
        End Get
    End Property

    ''' <summary>
    ''' Gives one index step as a fraction of the normalized range: five values give a BarCount of 4
    ''' and a step of 0.25.
    ''' </summary>
    Private ReadOnly Property NormalizedRulerDelta() As Double Implements IRangeControlClient.NormalizedRulerDelta
        Get
            Return 1.0 / BarCount
        End Get
    End Property

    ''' <summary>
    ''' Fix truncates, so positions between indices round down: with a BarCount of 4, 0.6 becomes
    ''' 2.4 and then 2, and 1.0 becomes 4.
    ''' </summary>
    Private Function GetValue(ByVal normalizedValue As Double) As Object Implements IRangeControlClient.GetValue
        Dim index As Integer = CInt(Fix(normalizedValue * BarCount))
        Return index
    End Function

    ''' <summary>
    ''' This is the inverse of GetValue; VB's / operator divides in floating point, so index 3 with
    ''' a BarCount of 4 gives 0.75 rather than 0.
    ''' </summary>
    Private Function GetNormalizedValue(ByVal value As Object) As Double Implements IRangeControlClient.GetNormalizedValue
        Dim index As Integer = CInt(Fix(value))
        Return index / BarCount
    End Function

    Private Function ValueToString(ByVal normalizedValue As Double) As String Implements IRangeControlClient.ValueToString
        If _data.Count < 1 Then
            Return String.Empty
        Else
            ' A position's key is the one at GetValue's bar index: with five values BarCount is 4,
            ' so 0.5 gives index 2 and 1.0 gives index 4, the last key.
            Dim index As Integer = CInt(GetValue(normalizedValue))
            ' Indices at or past Count produce an empty label.
            If index < _data.Count Then
                Return _data.Keys.ElementAtOrDefault(index)
            Else
                Return String.Empty
            End If
        End If
    End Function

    Private Sub DrawContent(ByVal e As RangeControlPaintEventArgs) Implements IRangeControlClient.DrawContent
        ' Rectangle is a structure, so rect is a copy and the adjustments below leave
        ' e.ContentBounds unchanged.
        Dim rect As Rectangle = e.ContentBounds
        ' Inflate(0, -3) moves the top down 3 pixels and the bottom up 3, so a 40-pixel-high area
        ' becomes 34.
        rect.Inflate(0, -3)
        ' This subtracts the bottom indent through the interface; RangeBoxBottomIndent returns 0,
        ' so the height does not change here.
        rect.Height -= CType(Me, IRangeControlClient).RangeBoxBottomIndent
        DrawGraph(e, rect)
    End Sub

    Private Function CreateSparkline(ByVal lineColor As Color) As SparklineEdit
        Dim sparkline As New SparklineEdit()
        ' The values are taken from _data in dictionary order and converted to Double.
        sparkline.Data = _data.Select(Function(num) Decimal.ToDouble(num.Value)).ToArray()
        sparkline.Properties.View.Color = lineColor
        sparkline.BorderStyle = BorderStyles.NoBorder
        Return sparkline
    End Function

    Protected Overridable Sub DrawGraph(ByVal e As RangeControlPaintEventArgs, ByVal contentBounds As Rectangle)
        Using sparkline As SparklineEdit = CreateSparkline(_color)
            ' The paint surface is cleared before the bitmap is drawn onto it.
            e.Graphics.Clear(Color.Transparent)
            ' The area grows by one pixel on each side, which undoes part of the shrink made in
            ' DrawContent.
            contentBounds.Inflate(1, 1)
            sparkline.Size = contentBounds.Size
            ' Each listed style installs a new view with its maximum point highlighted in red; any
            ' other style value keeps the view set up in CreateSparkline.
            Select Case _rangeStyle
                Case SparklineStype.Area
                    Dim areaView = New AreaSparklineView() With {.AreaOpacity = CByte(_opacity), .MaxPointColor = Color.Red, .MarkerColor = Color.AliceBlue, .HighlightMaxPoint = True}
                    sparkline.Properties.View = areaView
                Case SparklineStype.Bar
                    Dim barView = New BarSparklineView() With {.MaxPointColor = Color.Red, .HighlightMaxPoint = True}
                    sparkline.Properties.View = barView
                Case SparklineStype.Line
                    Dim lineView = New LineSparklineView() With {.MaxPointColor = Color.Red, .MarkerColor = Color.AliceBlue, .HighlightMaxPoint = True}
                    lineView.SetSizeForAllMarkers(10)
                    sparkline.Properties.View = lineView
                Case SparklineStype.WinLoss
                    Dim winLossView = New WinLossSparklineView() With {.MaxPointColor = Color.Red, .HighlightMaxPoint = True}
                    sparkline.Properties.View = winLossView
            End Select

            ' The bitmap is at least 200 by 50 pixels even for a smaller area. It is drawn from
            ' the area's left edge, two pixels below its top.
            Using bmp As New Bitmap(Math.Max(sparkline.Size.Width, 200), Math.Max(sparkline.Size.Height, 50))
                sparkline.DrawToBitmap(bmp, New Rectangle(0, 0, bmp.Width, bmp.Height))
                e.Graphics.DrawImage(bmp, contentBounds.X, contentBounds.Y + 2)
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Counts the gaps between points rather than the points: five values give 4, so a normalized
    ''' 1.0 maps to the last index.
    ''' </summary>
    Private ReadOnly Property BarCount() As Integer
        Get
            Return Data.Length - 1
        End Get
    End Property

    Private ReadOnly Property RangeBoxTopIndent() As Integer Implements IRangeControlClient.RangeBoxTopIndent
        Get
            Return 0
        End Get
    End Property

    Private ReadOnly Property RangeBoxBottomIndent() As Integer Implements IRangeControlClient.RangeBoxBottomIndent
        Get
            Return 0
        End Get
    End Property

    ''' <summary>
    ''' Snaps both ends of the range to whole indices. If they collapse to one index, the range
    ''' widens to two steps, clamped to 0..BarCount. With a BarCount of 4, 0.8..0.9 gives index 3
    ''' for both; the maximum becomes Min(5, 4) = 4 and the minimum 2, so the range becomes
    ''' 0.5..1.0. Likewise, 0.1..0.2 becomes 0..0.5.
    ''' </summary>
    Private Sub ValidateRange(ByVal info As NormalizedRangeInfo) Implements IRangeControlClient.ValidateRange
        Dim minIndex As Integer = CInt(Fix(info.Range.Minimum * BarCount))
        Dim maxIndex As Integer = CInt(Fix(info.Range.Maximum * BarCount))
        If maxIndex = minIndex Then
            maxIndex = Math.Min(minIndex + 2, BarCount)
            minIndex = Math.Max(0, maxIndex - 2)
        End If
        info.Range.Minimum = minIndex / BarCount
        info.Range.Maximum = maxIndex / BarCount
    End Sub

    Private Sub OnRangeControlChanged(ByVal rangeControl As IRangeControl) Implements IRangeControlClient.OnRangeControlChanged
    End Sub

    Private Sub OnResize() Implements IRangeControlClient.OnResize
    End Sub

    Private Sub Calculate(ByVal contentRect As Rectangle) Implements IRangeControlClient.Calculate
    End Sub

    ''' <summary>
    ''' Caps the zoom scale at 10; smaller values pass through unchanged.
    ''' </summary>
    Private Function ValidateScale(ByVal newScale As Double) As Double Implements IRangeControlClient.ValidateScale
        Return Math.Min(10.0, newScale)
    End Function
End Class
