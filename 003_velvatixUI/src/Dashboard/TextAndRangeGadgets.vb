Imports DevExpress.XtraEditors

Namespace Dashboard

    ''' <summary>A gadget that shows the text of its display range (cells joined by spaces, rows by line breaks; HTML tags allowed).</summary>
    Public Class TextGadget
        Inherits UCGadget

        ''' <summary>
        ''' With AutoSizeMode None the label keeps the size that docking gives it instead of
        ''' resizing to its text, so long text cannot push the gadget's layout around.
        ''' </summary>
        Friend ReadOnly Label1 As New LabelControl With {.Dock = DockStyle.Fill, .AllowHtmlString = True, .AutoSizeMode = LabelAutoSizeMode.None}

        Sub New(ByVal id As String)
            MyBase.New(id)
            ' The label is added once in the constructor; LoadGadget and RefreshGadget only
            ' replace its text.
            GadgetRootPanel.Controls.Add(Label1)
        End Sub

        Public Overrides Sub LoadGadget()
            Try
                ' Settings are read only while none are held, so settings already restored are not
                ' read again on later loads.
                If _settings Is Nothing Then Call ReadGadgetSettingFromRFMSC(GadgetID)
                ' _xls is cleared before the read, the same as RefreshGadget does, so the text is
                ' built only after the held workbook has been dropped.
                _xls = Nothing
                ShowText()
            Catch ex As Exception
                ' Errors are logged and reported through SendMsg rather than thrown out of
                ' LoadGadget, and the label keeps whatever text it had.
                TextLogger.Log(ex)
                SendMsg(ex)
            End Try
        End Sub

        Public Overrides Sub RefreshGadget()
            Try
                _xls = Nothing
                ' The base refresh runs before ShowText, so the text is read only after the base
                ' class has done its refresh.
                MyBase.RefreshGadget()
                ShowText()
            Catch ex As Exception
                TextLogger.Log(ex)
                SendMsg(ex)
            End Try
        End Sub

        Private Sub ShowText()
            Dim dt = ReadData(Me.DataRange, True)
            If dt Is Nothing Then
                Label1.Text = String.Empty
                Return
            End If
            ' Empty cells, including DBNull, which Convert.ToString turns into "", are dropped
            ' before joining. For example, the rows ("Total", "", 42) and ("Note", "ok") become
            ' "Total 42" and "Note ok" on two lines. A row with no non-empty cells still adds an
            ' empty line.
            Label1.Text = String.Join(Environment.NewLine, dt.Rows.Cast(Of DataRow)().Select(Function(r) String.Join(" ", r.ItemArray.Select(Function(v) Convert.ToString(v)).Where(Function(s) s <> ""))))
        End Sub
    End Class

    Public Class TextGadgetLayoutItem
        Inherits GadgetLayoutItem
        Protected Overrides Function GetGadgetIcon() As System.Drawing.Image
            Return velvatix.BO.ResourceProxy.GetImg("miniText", Nothing)
        End Function
        Protected Overrides Function GetGadgetName() As String
            Return SatResourceProxy.ResStr("Text Gadget")
        End Function
        Public Function GetGadget() As TextGadget
            ' This returns Nothing when the hosted control is not a TextGadget.
            Return TryCast(Me.controlCore, TextGadget)
        End Function
    End Class

    Public Class TextGadgetLayoutItemProperties
        Inherits GadgetLayoutItemProperties
        Public Overrides Function Clone() As DevExpress.XtraLayout.BasePropertyGridObjectWrapper
            Return New TextGadgetLayoutItemProperties
        End Function
    End Class

    ''' <summary>
    ''' A gadget with a range control over the values of its display range (first column the labels, second the numbers,
    ''' drawn as a sparkline); choosing a range runs _rangeCommand with "from" and "to" (the labels at the range ends).
    ''' </summary>
    Public Class RangeControlGadget
        Inherits UCGadget

        Friend ReadOnly RangeControl1 As New RangeControl With {.Dock = DockStyle.Fill}
        ''' <summary>
        ''' Both fields start empty rather than Nothing, so the IsNullOrEmpty checks and the XML
        ''' save always have a string to work with.
        ''' </summary>
        Friend _rangeCommand As String = String.Empty
        Friend _chartGadget As String = String.Empty
        Private _client As CustomRangeClient
        ''' <summary>
        ''' _keys holds the label at each position of the sparkline, so RangeChanged can turn a
        ''' numeric position back into a label. It is empty while a chart is the client.
        ''' </summary>
        Private _keys As New List(Of String)

        Sub New(ByVal id As String)
            MyBase.New(id)
            GadgetRootPanel.Controls.Add(RangeControl1)
            ' The handler is attached once here, so a reload does not add a second handler.
            AddHandler RangeControl1.RangeChanged, AddressOf RangeControl1_RangeChanged
        End Sub

        Public Overrides Sub LoadGadget()
            Try
                If _settings Is Nothing Then Call ReadGadgetSettingFromRFMSC(GadgetID)
                _xls = Nothing
                LoadRange()
            Catch ex As Exception
                TextLogger.Log(ex)
                SendMsg(ex)
            End Try
        End Sub

        Public Overrides Sub RefreshGadget()
            Try
                _xls = Nothing
                MyBase.RefreshGadget()
                LoadRange()
            Catch ex As Exception
                TextLogger.Log(ex)
                SendMsg(ex)
            End Try
        End Sub

        Private Sub LoadRange()
            ' With a chart gadget of the dashboard chosen, the range control shows that chart and its range is what the chart shows.
            Dim chart = If(String.IsNullOrEmpty(_chartGadget) OrElse MyDashboard() Is Nothing, Nothing, MyDashboard.GetChartGadgetById(_chartGadget))
            If chart IsNot Nothing Then
                ' Clearing _keys makes RangeChanged pass the chart's own range values through as
                ' text.
                _keys = New List(Of String)
                RangeControl1.Client = chart.ChartControl1
                Return
            End If
            Dim data As New Dictionary(Of String, Decimal)
            Dim dt = ReadData(Me.DataRange, False)
            ' A range with fewer than two columns, or no data at all, still gets a client, but one
            ' with no points.
            If dt IsNot Nothing AndAlso dt.Columns.Count >= 2 Then
                For Each r As DataRow In dt.Rows
                    Dim k = Convert.ToString(r(0))
                    ' For duplicate labels the first row wins, blank labels are skipped, and a
                    ' value that is not numeric counts as 0. For example, the rows (A,5), (A,7),
                    ' ("",3) and (B,"x") give A=5 and B=0.
                    If k = "" OrElse data.ContainsKey(k) Then Continue For
                    data(k) = If(IsNumeric(r(1)), CDec(r(1)), 0D)
                Next
            End If
            _keys = data.Keys.ToList()
            _client = New CustomRangeClient(data)
            RangeControl1.Client = _client
        End Sub

        Private Sub RangeControl1_RangeChanged(sender As Object, e As RangeControlRangeEventArgs)
            ' Without a command, moving the range does nothing.
            If String.IsNullOrEmpty(_rangeCommand) Then Return
            ' The sparkline's values are positions in _keys; a chart's values are its arguments.
            Dim label = Function(v As Object) If(_keys.Count = 0, Convert.ToString(v), _keys(Math.Max(0, Math.Min(_keys.Count - 1, CInt(Val(v))))))
            ' For example, with _keys A, B, C, a minimum of 0.4 gives CInt 0, which is "A". A
            ' maximum of 5 is clamped to 2, which is "C". A maximum of 1.6 rounds to 2, which is
            ' also "C".
            PrepareAndRunCommand(_rangeCommand, New Dictionary(Of String, String) From {{"from", label(e.Range.Minimum)}, {"to", label(e.Range.Maximum)}})
        End Sub

        Protected Overrides Function SaveSettingsToXML() As XElement
            Dim xEl = MyBase.SaveSettingsToXML()
            xEl.SetElementValue("_rangeCommand", _rangeCommand)
            xEl.SetElementValue("_chartGadget", _chartGadget)
            Return xEl
        End Function

        Protected Overrides Sub RestoreSettingFromXML(ByVal xmlStr As String)
            MyBase.RestoreSettingFromXML(xmlStr)
            ' When an element is missing, as in settings saved before these fields existed, the
            ' axis value is Nothing, and Nz turns it into an empty string.
            _rangeCommand = StrUtilities.Nz(_settings...<_rangeCommand>.Value, String.Empty)
            _chartGadget = StrUtilities.Nz(_settings...<_chartGadget>.Value, String.Empty)
        End Sub
    End Class

    Public Class RangeControlGadgetLayoutItem
        Inherits GadgetLayoutItem
        Protected Overrides Function GetGadgetIcon() As System.Drawing.Image
            Return velvatix.BO.ResourceProxy.GetImg("miniRange", Nothing)
        End Function
        Protected Overrides Function GetGadgetName() As String
            Return SatResourceProxy.ResStr("Range Gadget")
        End Function
        Public Function GetGadget() As RangeControlGadget
            Return TryCast(Me.controlCore, RangeControlGadget)
        End Function
    End Class

    Public Class RangeControlGadgetLayoutItemProperties
        Inherits GadgetLayoutItemProperties

        Public ReadOnly Property GadgetLayoutItem As RangeControlGadgetLayoutItem
            Get
                ' Both properties below dereference this without a check, so they fail when the
                ' wrapper holds another kind of layout item.
                Return TryCast(WrappedObject, RangeControlGadgetLayoutItem)
            End Get
        End Property

        <System.ComponentModel.Description("The URL command run with the chosen range (from, to)")>
        Public Property RangeCommand As String
            Get
                Return GadgetLayoutItem.GetGadget()._rangeCommand
            End Get
            Set(value As String)
                GadgetLayoutItem.GetGadget()._rangeCommand = StrUtilities.Nz(value, String.Empty)
            End Set
        End Property

        ''' <summary>
        ''' The setter only stores the id. The chart is looked up by GetChartGadgetById in
        ''' LoadRange, so a new choice shows only after the next load or refresh.
        ''' </summary>
        <System.ComponentModel.TypeConverter(GetType(ChartGadgetIDConverter))>
        Public Property ChartGadget As String
            Get
                Return GadgetLayoutItem.GetGadget()._chartGadget
            End Get
            Set(value As String)
                GadgetLayoutItem.GetGadget()._chartGadget = StrUtilities.Nz(value, String.Empty)
            End Set
        End Property

        ''' <summary>
        ''' The clone is a new wrapper with nothing wrapped and no settings carried over.
        ''' </summary>
        Public Overrides Function Clone() As DevExpress.XtraLayout.BasePropertyGridObjectWrapper
            Return New RangeControlGadgetLayoutItemProperties
        End Function
    End Class

    ''' <summary>The dashboard's layout customization form (the layout control's own customization form).</summary>
    Public Class DDBLayout
        Inherits DevExpress.XtraLayout.Customization.CustomizationForm
    End Class

End Namespace
