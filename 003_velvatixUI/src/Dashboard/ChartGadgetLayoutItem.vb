' Registers the chart gadget with the layout system and exposes its settings to a property grid.
' ChartGadgetLayoutItem provides the icon and the localized name and returns its hosted control as
' a ChartGadget. ChartGadgetLayoutItemProperties wraps that layout item. Most of its properties
' read and write the gadget's Friend fields, which take effect the next time LoadGadget or
' RefreshGadget reads them. The remaining properties pass through to the layout item or to the
' live chart control. The numeric prefixes on the category names set the order of the groups in
' the grid.
Imports DevExpress.XtraLayout
Imports velvatix.Helper
Imports velvatix.Helper.StrUtilities


Namespace Dashboard
Public Class ChartGadgetLayoutItem
    Inherits velvatix.UI.Dashboard.GadgetLayoutItem

    Protected Overrides Function GetGadgetIcon() As System.Drawing.Image
        Return velvatix.BO.ResourceProxy.GetImg("Chart", Nothing)
    End Function

    Protected Overrides Function GetGadgetName() As String
        Return SatResourceProxy.ResStr("Chart Gadget")
    End Function


    Public Function GetGadget() As ChartGadget
        ' Returns Nothing when the hosted control is not a ChartGadget; the property wrapper
        ' dereferences the result directly, so it requires a ChartGadget host.
        Return TryCast(Me.controlCore, ChartGadget)
    End Function
End Class


Public Class ChartGadgetLayoutItemProperties
    Inherits BasePropertyGridObjectWrapper

    <System.ComponentModel.Browsable(False)> _
    Public ReadOnly Property GadgetLayoutItem() As ChartGadgetLayoutItem
        Get
            ' Every property below reaches the gadget through this cast of the wrapped object.
            Return TryCast(Me.WrappedObject, ChartGadgetLayoutItem)
        End Get
    End Property


    <System.ComponentModel.Category(".GadgetCode"), _
     System.ComponentModel.Description("Gadget code is used to identify datasource. So another button gadget can explicitly point out which data is going to be processed. " & _
    "Ex. phoebus://Form?id=ABC&gadget=Grid1 -> send all data of gadget Grid1 to a new form ABC.")> _
    Public Property GadgetCode() As String
        Get
            Return Me.GadgetLayoutItem.GetGadget()._gadgetCode
        End Get
        Set(ByVal value As String)
            ' Nz turns a cleared value into an empty string, so the field never holds Nothing; the
            ' same rule holds for the other string setters here.
            Me.GadgetLayoutItem.GetGadget()._gadgetCode = Nz(value, String.Empty)
        End Set
    End Property


    <System.ComponentModel.Category(".Title"), _
     System.ComponentModel.Description("The Gadget title")> _
    Public Property Title() As String
        Get
            Return Me.GadgetLayoutItem.GetGadget()._title
        End Get
        Set(ByVal value As String)
            Me.GadgetLayoutItem.GetGadget()._title = Nz(value, String.Empty)
        End Set
    End Property
    <System.ComponentModel.Category("9.Chart settings(for Advance users)")> _
    Public ReadOnly Property Series() As DevExpress.XtraCharts.SeriesCollection

        Get
            ' Returns the control's live series collection, so grid edits change the chart at
            ' once; SaveSettingsToXML keeps them through the layout string. Because series exist
            ' after such edits, quick-setting columns are no longer applied on load.
            Return Me.GadgetLayoutItem.GetGadget().ChartControl1.Series
        End Get

    End Property


    <System.ComponentModel.Category("9.Chart settings(for Advance users)")> _
    Public ReadOnly Property Chart() As DevExpress.XtraCharts.ChartControl

        Get
            ' Exposes the whole chart control for advanced editing; its changes are saved only as
            ' far as the layout string captures them.
            Return Me.GadgetLayoutItem.GetGadget().ChartControl1
        End Get

    End Property
    <System.ComponentModel.Category("7.Chart quick settings"), _
    System.ComponentModel.Description("The standard pallete of the chart"), _
   System.ComponentModel.TypeConverter(GetType(PalleteNameNameConverter))> _
    Public Property ColorSet() As String
        Get
            Return Me.GadgetLayoutItem.GetGadget().ChartControl1.PaletteName
        End Get
        Set(ByVal value As String)
            value = Nz(value, String.Empty)
            ' The palette is assigned only when it differs, and it is written straight to the
            ' control rather than to a gadget field.
            If ColorSet <> value Then
                Me.GadgetLayoutItem.GetGadget().ChartControl1.PaletteName = value
            End If

        End Set
    End Property


    <System.ComponentModel.Category("6.Chart Title")> _
    Public Property ChartTitle() As String
        Get
            Return Me.GadgetLayoutItem.GetGadget()._chartTitle

        End Get
        Set(ByVal value As String)
            value = Nz(value, String.Empty)
            ' Only the field changes here; the chart's first title text is replaced with it on the
            ' next load or refresh.
            If Not value.Equals(Me.GadgetLayoutItem.GetGadget()._chartTitle) Then
                Me.GadgetLayoutItem.GetGadget()._chartTitle = Nz(value, String.Empty)
            End If
        End Set
    End Property


    <System.ComponentModel.Category("6.Chart Title")> _
    Public Property ChartSubTitle() As String
        Get
            Return Me.GadgetLayoutItem.GetGadget()._chartSubTitle
        End Get
        Set(ByVal value As String)
            value = Nz(value, String.Empty)
            If Not value.Equals(Me.GadgetLayoutItem.GetGadget()._chartSubTitle) Then
                ' Applied to the chart's second title on the next load or refresh, which adds that
                ' title if it is missing.
                Me.GadgetLayoutItem.GetGadget()._chartSubTitle = Nz(value, String.Empty)
            End If
        End Set
    End Property

    <System.ComponentModel.Category("6.Chart Title")> _
    Public ReadOnly Property Titles() As DevExpress.XtraCharts.ChartTitleCollection
        Get
            ' Direct access to the title collection; texts at index 0 and 1 are overwritten on
            ' load and refresh by ChartTitle and ChartSubTitle.
            Return Me.GadgetLayoutItem.GetGadget().ChartControl1.Titles
        End Get
    End Property


    <System.ComponentModel.Category("8.Chart quick settings"), _
     System.ComponentModel.Description("Argument column"), _
    System.ComponentModel.TypeConverter(GetType(ColumnNameNameConverter_ForChartGadget))> _
    Public Property ArgumentColumn() As String
        Get
            Return Me.GadgetLayoutItem.GetGadget()._XAxisName
        End Get
        Set(ByVal value As String)
            value = Nz(value, String.Empty)
            ' Changing the argument column does not rebuild existing series, because series are
            ' created from the columns only when the chart has none, or by ResetLayout.
            If Not value.Equals(Me.GadgetLayoutItem.GetGadget()._XAxisName) Then
                Me.GadgetLayoutItem.GetGadget()._XAxisName = value
            End If

        End Set
    End Property

    <System.ComponentModel.Category("8.Chart quick settings"), _
     System.ComponentModel.Description("The Series #1"), _
    System.ComponentModel.TypeConverter(GetType(ColumnNameNameConverter_ForChartGadget))> _
    Public Property Series1() As String
        Get
            Return Me.GadgetLayoutItem.GetGadget()._Series1
        End Get
        Set(ByVal value As String)
            value = Nz(value, String.Empty)
            ' Each series slot stores a column name, or a comma-separated list used as value
            ' members; an empty value leaves that slot without a series.
            If Not value.Equals(Me.GadgetLayoutItem.GetGadget()._Series1) Then
                Me.GadgetLayoutItem.GetGadget()._Series1 = value
            End If
        End Set
    End Property


    <System.ComponentModel.Category("8.Chart quick settings"), _
    System.ComponentModel.Description("The Series #2"), _
    System.ComponentModel.TypeConverter(GetType(ColumnNameNameConverter_ForChartGadget))> _
    Public Property Series2() As String
        Get
            Return Me.GadgetLayoutItem.GetGadget()._Series2
        End Get
        Set(ByVal value As String)
            value = Nz(value, String.Empty)
            If Not value.Equals(Me.GadgetLayoutItem.GetGadget()._Series2) Then
                Me.GadgetLayoutItem.GetGadget()._Series2 = value
            End If
        End Set
    End Property

    <System.ComponentModel.Category("8.Chart quick settings"), _
     System.ComponentModel.Description("The Series #3"), _
    System.ComponentModel.TypeConverter(GetType(ColumnNameNameConverter_ForChartGadget))> _
    Public Property Series3() As String
        Get
            Return Me.GadgetLayoutItem.GetGadget()._Series3
        End Get
        Set(ByVal value As String)
            value = Nz(value, String.Empty)
            If Not value.Equals(Me.GadgetLayoutItem.GetGadget()._Series3) Then
                Me.GadgetLayoutItem.GetGadget()._Series3 = value
            End If
        End Set
    End Property


    <System.ComponentModel.Category("8.Chart quick settings"), _
     System.ComponentModel.Description("The Series #4"), _
    System.ComponentModel.TypeConverter(GetType(ColumnNameNameConverter_ForChartGadget))> _
    Public Property Series4() As String
        Get
            Return Me.GadgetLayoutItem.GetGadget()._Series4
        End Get
        Set(ByVal value As String)
            value = Nz(value, String.Empty)
            If Not value.Equals(Me.GadgetLayoutItem.GetGadget()._Series4) Then
                Me.GadgetLayoutItem.GetGadget()._Series4 = value
            End If

        End Set
    End Property
    <System.ComponentModel.Category("8.Chart quick settings"), _
     System.ComponentModel.Description("The Series #5"), _
    System.ComponentModel.TypeConverter(GetType(ColumnNameNameConverter_ForChartGadget))> _
    Public Property Series5() As String
        Get

            Return Me.GadgetLayoutItem.GetGadget()._Series5

        End Get
        Set(ByVal value As String)
            value = Nz(value, String.Empty)
            If Not value.Equals(Me.GadgetLayoutItem.GetGadget()._Series5) Then
                Me.GadgetLayoutItem.GetGadget()._Series5 = value
            End If
        End Set
    End Property
    <System.ComponentModel.Category("1.DataSource"), _
  System.ComponentModel.Description("The Gadget Template"), _
      System.ComponentModel.TypeConverter(GetType(TemplateNameConverter))> _
    Public Property Template() As String
        Get
            ' Template lives on the layout item; the gadget reads it as _template when choosing
            ' between query data and range data.
            Return Me.GadgetLayoutItem.Template
        End Get
        Set(ByVal value As String)
            Me.GadgetLayoutItem.Template = value
        End Set
    End Property

    <System.ComponentModel.TypeConverter(GetType(PivotGadgetIDConverter)), _
   System.ComponentModel.Category("1.DataSource"), _
   System.ComponentModel.Description("The Pivode Gadget, providing the data to chart")> _
    Public Property PivotGadget() As String
        Get
            Return Me.GadgetLayoutItem.GetGadget()._pivotGadget
        End Get
        Set(ByVal value As String)
            value = Nz(value, String.Empty)
            ' A non-empty value makes ReloadChart bind to that pivot gadget instead of reading
            ' table data.
            If Not value.Equals(Me.GadgetLayoutItem.GetGadget()._pivotGadget) Then
                Me.GadgetLayoutItem.GetGadget()._pivotGadget = value
            End If
        End Set
    End Property


    <System.ComponentModel.Category("2.Range"), _
 System.ComponentModel.Description("The Gadget Display range"), _
     System.ComponentModel.TypeConverter(GetType(TemplateNameRangeConverter))> _
    Public Property DisplayRange() As String
        Get
            Return Me.GadgetLayoutItem.DisplayRange
        End Get
        Set(ByVal value As String)
            ' Range used when the gadget reads its data through ReadData.
            Me.GadgetLayoutItem.DisplayRange = value
        End Set
    End Property


    <System.ComponentModel.Category("3.Appearance"), _
System.ComponentModel.DefaultValue(0), _
    System.ComponentModel.Description("The Gadget border")> _
    Public Property BorderStyle() As DevExpress.XtraEditors.Controls.BorderStyles
        Get
            Return Me.GadgetLayoutItem.BorderStyle
        End Get
        Set(ByVal value As DevExpress.XtraEditors.Controls.BorderStyles)
            ' LoadGadget applies this value to the gadget's root panel border.
            Me.GadgetLayoutItem.BorderStyle = value
        End Set
    End Property

    Public Overrides Function Clone() As BasePropertyGridObjectWrapper

        ' Returns a new wrapper with no wrapped object; nothing from this instance is copied.
        Return New ChartGadgetLayoutItemProperties

    End Function


End Class
End Namespace
