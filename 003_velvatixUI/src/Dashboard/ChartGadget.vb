' Shows a DevExpress chart inside a dashboard gadget, fed either by a pivot gadget looked up by id
' or by table data read for the gadget. LoadGadget and RefreshGadget follow the same path: apply
' the saved chart layout string, bind the data through ReloadChart, set a title and a subtitle,
' and build series from up to five configured columns only when the layout supplied none.
' SaveSettingsToXML and RestoreSettingFromXML keep the layout and the plain settings fields under
' matching element names. The fields are edited between loads through
' ChartGadgetLayoutItemProperties.
Imports velvatix.Helper
Imports velvatix.Helper.StrUtilities
Imports System.Xml.Linq


Namespace Dashboard
Public Class ChartGadget
    Inherits UCGadget
    ''' <summary>
    ''' Serialized chart layout from ChartExtentions, which is reapplied to the control on every
    ''' load and refresh.
    ''' </summary>
    Dim _chartLayout As String = String.Empty
    Friend _pivotGadget As String = String.Empty
    Friend _chartTitle As String = String.Empty
    Friend _chartSubTitle As String = String.Empty

    Friend _XAxisName As String = String.Empty
    ''' <summary>
    ''' Column names for the up to five quick-setting series, all plotted against the _XAxisName
    ''' argument column.
    ''' </summary>
    Friend _Series1 As String = String.Empty
    Friend _Series2 As String = String.Empty
    Friend _Series3 As String = String.Empty
    Friend _Series4 As String = String.Empty
    Friend _Series5 As String = String.Empty


    Sub New(ByVal id As String)
        MyBase.New()
        InitializeComponent()
        If String.IsNullOrWhiteSpace(id) Then
            ' A new gadget takes its id from the hash code of a fresh Guid, while an existing one
            ' keeps the id it was given; either way the control name becomes "G" plus the id, e.g.
            ' id "42" gives "G42".
            _gadgetID = Guid.NewGuid.GetHashCode
            _isNew = True


        Else
            _gadgetID = id
            _isNew = False

        End If
        Name = String.Format("G{0}", _gadgetID)
    End Sub

    Public Overrides Sub LoadGadget()
        Me.Cursor = Cursors.WaitCursor
        Try
            ' Settings are read only when none are loaded yet, so a gadget whose settings are
            ' already in memory is not read again.
            If _settings Is Nothing Then Call ReadGadgetSettingFromRFMSC(GadgetID)
            _xls = Nothing
            ChartControl1.SuspendLayout()
            ' The layout is applied before data binding and before the title and series checks
            ' below, so any titles or series it restores decide what those checks add.
            ChartExtentions.LoadFromString(ChartControl1, _chartLayout)
            ReloadChart()
            ChartControl1.BorderOptions.Visibility = DevExpress.Utils.DefaultBoolean.False
            ' Keeps title text at index 0 and subtitle at index 1: with no titles, both are added;
            ' with one title, it is renamed and the subtitle is appended; with two or more, the
            ' first two are overwritten.
            If ChartControl1.Titles.Count = 0 Then
                ChartControl1.Titles.Add(New DevExpress.XtraCharts.ChartTitle With {.Text = _chartTitle})
            Else
                ChartControl1.Titles(0).Text = _chartTitle
            End If
            If ChartControl1.Titles.Count = 1 Then
                ChartControl1.Titles.Add(New DevExpress.XtraCharts.ChartTitle With {.Text = _chartSubTitle})
            Else
                ChartControl1.Titles(1).Text = _chartSubTitle
            End If

            ' Quick-setting series are built only when the restored layout holds none, so series
            ' saved in the layout take precedence over the column settings.
            If IsEmptyChart() Then
                AddSeries(_XAxisName, _Series1)
                AddSeries(_XAxisName, _Series2)
                AddSeries(_XAxisName, _Series3)
                AddSeries(_XAxisName, _Series4)
                AddSeries(_XAxisName, _Series5)
            End If
            ChartControl1.ResumeLayout()
            ChartControl1.RuntimeHitTesting = True
            GadgetRootPanel.BorderStyle = _borderStyle
        Catch ex As Exception
            TextLogger.Log(ex)
            SendMsg(ex)
        End Try
        ' Placed after the Try block, so the cursor is reset even when an exception was caught and
        ' reported.
        Me.Cursor = Cursors.Arrow
    End Sub
    Protected Overrides Function SaveSettingsToXML() As System.Xml.Linq.XElement
        Dim xEl = MyBase.SaveSettingsToXML()

        ' The current chart layout is captured into the field before it is written, so edits made
        ' directly on the chart control are saved too.
        _chartLayout = ChartExtentions.SaveLayoutToString(ChartControl1)
        xEl.SetElementValue("_chartLayout", _chartLayout)
        xEl.SetElementValue("_chartTitle", _chartTitle)
        xEl.SetElementValue("_chartSubTitle", _chartSubTitle)
        xEl.SetElementValue("_XAxisName", _XAxisName)
        xEl.SetElementValue("_Series1", _Series1)
        xEl.SetElementValue("_Series2", _Series2)
        xEl.SetElementValue("_Series3", _Series3)
        xEl.SetElementValue("_Series4", _Series4)
        xEl.SetElementValue("_Series5", _Series5)
        xEl.SetElementValue("_pivotGadget", _pivotGadget)

        Return xEl
    End Function
    Protected Overrides Sub RestoreSettingFromXML(ByVal xmlStr As String)
        MyBase.RestoreSettingFromXML(xmlStr)
        ' Element names match those written by SaveSettingsToXML; a missing element yields Nothing
        ' from the descendant lookup, which Nz turns into an empty string. These reads run after
        ' the base call.
        _chartLayout = Nz(_settings...<_chartLayout>.Value, String.Empty)
        _chartTitle = Nz(_settings...<_chartTitle>.Value, String.Empty)
        _chartSubTitle = Nz(_settings...<_chartSubTitle>.Value, String.Empty)
        _XAxisName = Nz(_settings...<_XAxisName>.Value, String.Empty)
        _Series1 = Nz(_settings...<_Series1>.Value, String.Empty)
        _Series2 = Nz(_settings...<_Series2>.Value, String.Empty)
        _Series3 = Nz(_settings...<_Series3>.Value, String.Empty)
        _Series4 = Nz(_settings...<_Series4>.Value, String.Empty)
        _Series5 = Nz(_settings...<_Series5>.Value, String.Empty)
        _pivotGadget = Nz(_settings...<_pivotGadget>.Value, String.Empty)

    End Sub
    Public Overrides Sub ResetLayout()
        _chartLayout = String.Empty
        ChartControl1.Series.Clear()

        AddSeries(_XAxisName, _Series1)
        AddSeries(_XAxisName, _Series2)
        AddSeries(_XAxisName, _Series3)
        AddSeries(_XAxisName, _Series4)
        AddSeries(_XAxisName, _Series5)
        ' Unlike ReloadChart, this binds straight to ReadData for the display range, whatever
        ' _pivotGadget holds.
        ChartControl1.DataSource = ReadData(Me.DataRange, False)

    End Sub
    Private Function IsEmptyChart() As Boolean
        Return ChartControl1.Series.Count <= 0
    End Function
    Private Sub AddSeries(ByVal ArgumentColumn As String, ByVal SeriesColumn As String)
        ' An empty argument or series column skips the series, so unset slots among the five add
        ' nothing.
        If String.IsNullOrEmpty(ArgumentColumn) OrElse String.IsNullOrEmpty(SeriesColumn) Then Exit Sub
        Dim series1 As New DevExpress.XtraCharts.Series
        series1.LegendText = SeriesColumn
        series1.Name = SeriesColumn

        series1.LabelsVisibility = DevExpress.Utils.DefaultBoolean.True
        ' Sums the column per argument value, e.g. "Sales" gives "SUM([Sales])".
        series1.SummaryFunction = "SUM([" & SeriesColumn & "])"

        series1.ArgumentDataMember = ArgumentColumn
        ' Splitting on commas lets one setting supply several value data members.
        series1.ValueDataMembers.AddRange(SeriesColumn.Split(","))
        ChartControl1.Series.Add(series1)

    End Sub
    Public Overrides Sub RefreshGadget()
        Try
            Me.Cursor = Cursors.WaitCursor
            _xls = Nothing
            MyBase.RefreshGadget()
            ChartControl1.SuspendLayout()
            ChartExtentions.LoadFromString(ChartControl1, _chartLayout)
            ReloadChart()
            ChartControl1.BorderOptions.Visibility = DevExpress.Utils.DefaultBoolean.False
            If ChartControl1.Titles.Count = 0 Then
                ChartControl1.Titles.Add(New DevExpress.XtraCharts.ChartTitle With {.Text = _chartTitle})
            Else
                ChartControl1.Titles(0).Text = _chartTitle
            End If
            If ChartControl1.Titles.Count = 1 Then
                ChartControl1.Titles.Add(New DevExpress.XtraCharts.ChartTitle With {.Text = _chartSubTitle})
            Else
                ChartControl1.Titles(1).Text = _chartSubTitle
            End If

            If IsEmptyChart() Then
                AddSeries(_XAxisName, _Series1)
                AddSeries(_XAxisName, _Series2)
                AddSeries(_XAxisName, _Series3)
                AddSeries(_XAxisName, _Series4)
                AddSeries(_XAxisName, _Series5)
            End If

            ChartControl1.ResumeLayout()
        Catch ex As Exception
            TextLogger.Log(ex)
            SendMsg(ex)
        End Try
        Me.Cursor = Cursors.Arrow
    End Sub
    Private Sub ReloadChart()

        ' If a pivot id is set but no pivot gadget is found, the data source is left as it was.
        If Not String.IsNullOrEmpty(_pivotGadget) Then
            Dim pivotGad = MyDashboard.GetPivotGadgetById(_pivotGadget)
            If pivotGad IsNot Nothing Then
                ChartControl1.DataSource = pivotGad._pivot
                ChartControl1.PivotGridDataSourceOptions.RetrieveEmptyCells = False
                ' Only selected pivot cells are charted and empty cells are not retrieved.
                ChartControl1.PivotGridDataSourceOptions.SelectionOnly = True

            End If
        Else
            Dim dt As DataTable
            ' Query data is used only when there is no template and a query id is set; otherwise
            ' data is read for the display range.
            If String.IsNullOrWhiteSpace(_template) AndAlso Not String.IsNullOrEmpty(_qdID) Then
                dt = ReadQDData()
            Else
                dt = ReadData(Me.DataRange, False)
            End If

            ChartControl1.DataSource = dt
        End If

    End Sub
End Class
End Namespace
