' Exposes a pivot gadget's settings to a DevExpress property grid and supplies dropdown value
' lists for gadget properties. The wrapper keeps no state of its own: each property reads through
' the wrapped PivotGadgetLayoutItem on every call and either forwards to that item or reaches into
' fields on its gadget. The StringConverter classes feed the grid's dropdowns with template codes,
' with named ranges from the chosen template's workbook, and with column names for list, tree,
' layout-view, chart and tile gadgets. Every converter marks its list as non-exclusive, so typed
' values outside the list are still accepted. The range list depends on the Template value already
' set on the same object, so Template has to be chosen before DisplayRange offers anything.
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.Skins
Imports DevExpress.XtraLayout
Imports System.Drawing
Imports DevExpress.LookAndFeel
Imports System.ComponentModel
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraPivotGrid
Imports velvatix.Helper
Imports velvatix.BO
Imports velvatix.UI.Dashboard

Namespace Dashboard
    ''' <summary>
    ''' Property-grid face of one pivot gadget's layout item. Title, gadget code, commands and the
    ''' pivot control belong to the gadget. Template, range, lines, border, headers and totals
    ''' belong to the layout item. CompactLayout is worked out from the pivot's own options.
    ''' </summary>
    Public Class PivotGadgetLayoutItemProperties
        Inherits DevExpress.XtraLayout.BasePropertyGridObjectWrapper
        Protected ReadOnly Property GadgetLayoutItem As PivotGadgetLayoutItem
            Get
                ' TryCast yields Nothing when the wrapped object is not a PivotGadgetLayoutItem.
                ' Of the properties below, only CompactLayout tests for Nothing before using the
                ' result.
                Return TryCast(WrappedObject, PivotGadgetLayoutItem)
            End Get
        End Property

        ''' <summary>
        ''' The digit and dot prefixes give the categories a fixed order when they are sorted by
        ''' name. The character '.' (code 46) sorts ahead of '1' (code 49), so GadgetCode and Title
        ''' come before the numbered groups.
        ''' </summary>
        <CategoryAttribute("9.Pivot View")>
        Public ReadOnly Property PivotView As PivotGridControl
            Get
                ' Only the reference is read-only. The object returned is the gadget's own pivot
                ' control, so changes made to its sub-properties act on the pivot being displayed.
                Return Me.GadgetLayoutItem.GetGadget()._pivot
            End Get
        End Property

        <CategoryAttribute(".GadgetCode"),
         DescriptionAttribute("Gadget code is used to identify datasource. So another button gadget can explicitly point out which data is going to be processed. Ex. phoebus://Form?id=ABC&gadget=Grid1 -> send all data of gadget Grid1 to a new form ABC.")>
        Public Property GadgetCode As String
            Get
                ' Gadget code and title are stored in fields on the gadget, not on the layout
                ' item, so they travel with the gadget instance.
                Return Me.GadgetLayoutItem.GetGadget()._gadgetCode
            End Get
            Set(value As String)
                Me.GadgetLayoutItem.GetGadget()._gadgetCode = Nz(value, String.Empty)
            End Set
        End Property

        <CategoryAttribute(".Title"),
         DescriptionAttribute("The Gadget title")>
        Public Property Title As String
            Get
                Return Me.GadgetLayoutItem.GetGadget()._title
            End Get
            Set(value As String)
                Me.GadgetLayoutItem.GetGadget()._title = Nz(value, String.Empty)
            End Set
        End Property

#Region "Template"
        <CategoryAttribute("1.Template"),
         DescriptionAttribute("The Gadget Template"),
         TypeConverter(GetType(TemplateNameConverter))>
        Public Property Template As String
            Get
                ' Template is held by the layout item. Its dropdown comes from
                ' TemplateNameConverter, and the chosen value is what TemplateNameRangeConverter
                ' later reads by name to build the DisplayRange list.
                Return Me.GadgetLayoutItem.Template
            End Get
            Set(value As String)
                Me.GadgetLayoutItem.Template = value
            End Set
        End Property

#End Region

#Region "Display Range"
        <CategoryAttribute("2.Display Range"),
         DescriptionAttribute("The Gadget Display range"),
         TypeConverter(GetType(TemplateNameRangeConverter))>
        Public Property DisplayRange As String
            Get
                ' The DisplayRange dropdown lists the named entries of the workbook for the
                ' current Template. While Template is empty, the list is empty, although a typed
                ' value is still accepted.
                Return Me.GadgetLayoutItem.DisplayRange
            End Get
            Set(value As String)
                Me.GadgetLayoutItem.DisplayRange = value
            End Set
        End Property

#End Region

#Region "Appearance - Drawing"
        ''' <summary>
        ''' Stored nowhere; the value is derived from and written to two pivot options, so it stays
        ''' in step with whatever the pivot currently holds.
        ''' </summary>
        <DescriptionAttribute("The Gadget Compact/full Layout"),
     CategoryAttribute("4.Appearance Drawing")>
        Public Property CompactLayout As Boolean
            Get
                If Me.GadgetLayoutItem IsNot Nothing Then
                    ' True only when row totals sit in Tree position. A pivot whose
                    ' RowTotalsLocation is Near reads as False here, even though the setter never
                    ' produces Near.
                    Return Me.GadgetLayoutItem.GetGadget()._pivot.OptionsView.RowTotalsLocation = PivotRowTotalsLocation.Tree
                End If
                Return False
            End Get
            Set(value As Boolean)
                ' With no pivot layout item wrapped, setting the property does nothing.
                If Me.GadgetLayoutItem Is Nothing Then Exit Property
                If value Then
                    ' The two options are always changed together. Setting True gives Tree totals
                    ' and Control scrolling, and reading back gives True. Setting False gives Far
                    ' totals and CellsArea scrolling, and reading back gives False.
                    Me.GadgetLayoutItem.GetGadget()._pivot.OptionsView.RowTotalsLocation = PivotRowTotalsLocation.Tree
                    Me.GadgetLayoutItem.GetGadget()._pivot.OptionsBehavior.HorizontalScrolling = PivotGridScrolling.Control
                Else
                    Me.GadgetLayoutItem.GetGadget()._pivot.OptionsView.RowTotalsLocation = PivotRowTotalsLocation.Far
                    Me.GadgetLayoutItem.GetGadget()._pivot.OptionsBehavior.HorizontalScrolling = PivotGridScrolling.CellsArea
                End If
            End Set
        End Property
#End Region

#Region "Appearance - Drawing"
        ''' <summary>
        ''' The line, header and total flags below hand the value to the layout item. Applying it to
        ''' the pivot is left to that item.
        ''' </summary>
        <DescriptionAttribute("The Gadget ShowHorzLines"),
         CategoryAttribute("4.Appearance Drawing")>
        Public Property ShowHorzLines As Boolean
            Get
                Return Me.GadgetLayoutItem.ShowHorzLines
            End Get
            Set(value As Boolean)
                Me.GadgetLayoutItem.ShowHorzLines = value
            End Set
        End Property

        <DescriptionAttribute("The Gadget ShowVertLines"),
         CategoryAttribute("4.Appearance Drawing")>
        Public Property ShowVertLines As Boolean
            Get
                Return Me.GadgetLayoutItem.ShowVertLines
            End Get
            Set(value As Boolean)
                Me.GadgetLayoutItem.ShowVertLines = value
            End Set
        End Property

        ''' <summary>
        ''' DefaultValue(NoBorder) tells the property grid which value counts as default. Any other
        ''' border shows as changed, and a reset returns it to NoBorder.
        ''' </summary>
        <DescriptionAttribute("The Gadget border"),
         DefaultValue(BorderStyles.NoBorder),
         CategoryAttribute("4.Appearance Drawing")>
        Public Property BorderStyle As DevExpress.XtraEditors.Controls.BorderStyles
            Get
                Return Me.GadgetLayoutItem.BorderStyle
            End Get
            Set(value As DevExpress.XtraEditors.Controls.BorderStyles)
                Me.GadgetLayoutItem.BorderStyle = value
            End Set
        End Property
#End Region

#Region "Appearance - Header"
        ''' <summary>
        ''' The category "3.Appearance - Header" shares the "3." prefix with "3.Appearance - Total".
        ''' When sorted by name, the Header group comes before the Total group ('H' before 'T').
        ''' </summary>
        <DescriptionAttribute("The Gadget ShowFilterSeparatorBar"),
         CategoryAttribute("3.Appearance - Header")>
        Public Property ShowFilterSeparatorBar As Boolean
            Get
                Return Me.GadgetLayoutItem.ShowFilterSeparatorBar
            End Get
            Set(value As Boolean)
                Me.GadgetLayoutItem.ShowFilterSeparatorBar = value
            End Set
        End Property

        <DescriptionAttribute("The Gadget ShowFilterHeaders"),
         CategoryAttribute("3.Appearance - Header")>
        Public Property ShowFilterHeaders As Boolean
            Get
                Return Me.GadgetLayoutItem.ShowFilterHeaders
            End Get
            Set(value As Boolean)
                Me.GadgetLayoutItem.ShowFilterHeaders = value
            End Set
        End Property

        <DescriptionAttribute("The Gadget ShowColumnHeaders"),
         CategoryAttribute("3.Appearance - Header")>
        Public Property ShowColumnHeaders As Boolean
            Get
                Return Me.GadgetLayoutItem.ShowColumnHeaders
            End Get
            Set(value As Boolean)
                Me.GadgetLayoutItem.ShowColumnHeaders = value
            End Set
        End Property

        <DescriptionAttribute("The Gadget ShowRowHeaders"),
         CategoryAttribute("3.Appearance - Header")>
        Public Property ShowRowHeaders As Boolean
            Get
                Return Me.GadgetLayoutItem.ShowRowHeaders
            End Get
            Set(value As Boolean)
                Me.GadgetLayoutItem.ShowRowHeaders = value
            End Set
        End Property

        <DescriptionAttribute("The Gadget ShowDataHeaders"),
         CategoryAttribute("3.Appearance - Header")>
        Public Property ShowDataHeaders As Boolean
            Get
                Return Me.GadgetLayoutItem.ShowDataHeaders
            End Get
            Set(value As Boolean)
                Me.GadgetLayoutItem.ShowDataHeaders = value
            End Set
        End Property
#End Region

#Region "Appearance - Total"
        <DescriptionAttribute("The Gadget ShowRowGrandTotals"),
         CategoryAttribute("3.Appearance - Total")>
        Public Property ShowRowGrandTotals As Boolean
            Get
                Return Me.GadgetLayoutItem.ShowRowGrandTotals
            End Get
            Set(value As Boolean)
                Me.GadgetLayoutItem.ShowRowGrandTotals = value
            End Set
        End Property

        <DescriptionAttribute("The Gadget ShowRowTotals"),
         CategoryAttribute("3.Appearance - Total")>
        Public Property ShowRowTotals As Boolean
            Get
                Return Me.GadgetLayoutItem.ShowRowTotals
            End Get
            Set(value As Boolean)
                Me.GadgetLayoutItem.ShowRowTotals = value
            End Set
        End Property

        <DescriptionAttribute("The Gadget ShowRowGrandTotalHeader"),
         CategoryAttribute("3.Appearance - Total")>
        Public Property ShowRowGrandTotalHeader As Boolean
            Get
                Return Me.GadgetLayoutItem.ShowRowGrandTotalHeader
            End Get
            Set(value As Boolean)
                Me.GadgetLayoutItem.ShowRowGrandTotalHeader = value
            End Set
        End Property

        <DescriptionAttribute("The Gadget ShowColumnGrandTotals"),
         CategoryAttribute("3.Appearance - Total")>
        Public Property ShowColumnGrandTotals As Boolean
            Get
                Return Me.GadgetLayoutItem.ShowColumnGrandTotals
            End Get
            Set(value As Boolean)
                Me.GadgetLayoutItem.ShowColumnGrandTotals = value
            End Set
        End Property

        <DescriptionAttribute("The Gadget ShowColumnTotals"),
         CategoryAttribute("3.Appearance - Total")>
        Public Property ShowColumnTotals As Boolean
            Get
                Return Me.GadgetLayoutItem.ShowColumnTotals
            End Get
            Set(value As Boolean)
                Me.GadgetLayoutItem.ShowColumnTotals = value
            End Set
        End Property

        <DescriptionAttribute("The Gadget ShowColumnGrandTotalHeader"),
         CategoryAttribute("3.Appearance - Total")>
        Public Property ShowColumnGrandTotalHeader As Boolean
            Get
                Return Me.GadgetLayoutItem.ShowColumnGrandTotalHeader
            End Get
            Set(value As Boolean)
                Me.GadgetLayoutItem.ShowColumnGrandTotalHeader = value
            End Set
        End Property
#End Region

#Region "Commands"
        ''' <summary>
        ''' Read-only, but the list returned is the gadget's own. Items added, removed or edited
        ''' through it change the gadget's drill-down commands directly.
        ''' </summary>
        <CategoryAttribute("5. Commands"),
        DescriptionAttribute("Phoebus command, run when user right click")>
        Public ReadOnly Property DrillDownCommands As List(Of BO.Gadget.ContextMenuURLCommand)
            Get
                Return Me.GadgetLayoutItem.GetGadget.DrillDownCommands
            End Get
        End Property


        <CategoryAttribute("5. Commands"),
         DescriptionAttribute("Phoebus command, run when user select a record")>
        Public Property SelectCommand As String
            Get
                ' Select and double-click commands are plain strings kept on the gadget. Like
                ' GadgetCode and Title, their setters pass the value through Nz with String.Empty
                ' before storing it.
                Return Me.GadgetLayoutItem.GetGadget()._selectCommand
            End Get
            Set(value As String)
                Me.GadgetLayoutItem.GetGadget()._selectCommand = Nz(value, String.Empty)
            End Set
        End Property


        <CategoryAttribute("5. Commands"),
         DescriptionAttribute("Phoebus command, run when user double click a record")>
        Public Property DoubleClickCommand As String
            Get
                Return Me.GadgetLayoutItem.GetGadget()._doubleClickCommand
            End Get
            Set(value As String)
                Me.GadgetLayoutItem.GetGadget()._doubleClickCommand = Nz(value, String.Empty)
            End Set
        End Property
#End Region


        ''' <summary>
        ''' Returns a new, empty wrapper rather than a copy. Nothing is carried over, which is
        ''' enough because all state lives in the wrapped layout item.
        ''' </summary>
        Public Overrides Function Clone() As DevExpress.XtraLayout.BasePropertyGridObjectWrapper
            Return New PivotGadgetLayoutItemProperties
        End Function
    End Class
End Namespace
'-----------------------------------This for template name converter---------------------
Public Class TemplateNameConverter
    Inherits StringConverter

    ''' <summary>
    ''' Returning True makes the grid show a dropdown for this string property.
    ''' </summary>
    Public Overrides Function GetStandardValuesSupported(ByVal context As ITypeDescriptorContext) As Boolean
        Return True

    End Function

    ''' <summary>
    ''' Returning False lets the user type a template code that is not in the list.
    ''' </summary>
    Public Overrides Function GetStandardValuesExclusive(ByVal context As ITypeDescriptorContext) As Boolean
        Return False

    End Function

    Public Overrides Function GetStandardValues(ByVal context As ITypeDescriptorContext) As TypeConverter.StandardValuesCollection
        ' Runs the template info query each time the dropdown opens. Distinct collapses repeated
        ' codes, so two template records both coded "A" produce a single "A" entry.
        Dim templateNames As String() = (From tmpl In BO.TMPLInfoList.GetTMPLInfoList
                                 Select tmpl.TemplateCode
                                ).Distinct.ToArray
        Return New StandardValuesCollection(templateNames)

    End Function
End Class

Public Class TemplateNameRangeConverter
    Inherits StringConverter

    ''' <summary>
    ''' Returning True and then False, as in TemplateNameConverter, gives a dropdown that still
    ''' accepts typed text.
    ''' </summary>
    Public Overrides Function GetStandardValuesSupported(ByVal context As ITypeDescriptorContext) As Boolean
        Return True

    End Function

    Public Overrides Function GetStandardValuesExclusive(ByVal context As ITypeDescriptorContext) As Boolean
        Return False

    End Function

    Public Overrides Function GetStandardValues(ByVal context As ITypeDescriptorContext) As TypeConverter.StandardValuesCollection
        ' Late-bound read of a property named Template on the object being edited. Any wrapper
        ' exposing Template works; one without it raises a MissingMemberException from CallByName.
        ' The result is an Object, so Nothing or an empty string takes the first branch.
        Dim templateCode As Object = CallByName(context.Instance, "Template", CallType.Get)

        If String.IsNullOrEmpty(templateCode) Then
            ' With no template chosen there is no workbook to read, so no range names are offered.
            Return New StandardValuesCollection({})
        Else
            ' The file check must run before CreateTemplateIfNotExists. Otherwise it would see the
            ' file that call may just have made, and the dashboard cache would not be invalidated
            ' after a new template is made.
            Dim existed As Boolean = IO.File.Exists(FlexcelRepository.GetTemplateName(templateCode))
            Dim fileName As String = FlexcelRepository.CreateTemplateIfNotExists(templateCode)
            ' A template made just now replaces the workbook the dashboard built while there was none.
            If Not existed Then TryCast(TryCast(context.Instance, BasePropertyGridObjectWrapper)?.WrappedObject, GadgetLayoutItem)?.controlCore?.MyDashboard()?.InvalidateCache()
            ' Opens the template workbook and offers the Code of each of its name entries. Unlike
            ' the template list, repeated codes are not collapsed here.
            Dim rpt As New ExcelReader(fileName)
            Dim names As String() = (From info In rpt.GetNameInfos Select info.Code).ToArray
            Return New StandardValuesCollection(names)
        End If

    End Function
End Class

'-----------------------------------This for column name converter---------------------
Public Class ColumnNameNameConverter_ForListGadget
    Inherits StringConverter

    Public Overrides Function GetStandardValuesSupported(ByVal context As ITypeDescriptorContext) As Boolean
        Return True

    End Function

    Public Overrides Function GetStandardValuesExclusive(ByVal context As ITypeDescriptorContext) As Boolean
        Return False

    End Function

    ''' <summary>
    ''' Gives the columns of a list gadget's data. An edited object of any other wrapper type gets
    ''' an empty list.
    ''' </summary>
    Public Overrides Function GetStandardValues(ByVal context As ITypeDescriptorContext) As TypeConverter.StandardValuesCollection
        Dim propertyGridObject As ListGadgetLayoutItemProperties = TryCast(context.Instance, ListGadgetLayoutItemProperties)
        If propertyGridObject Is Nothing Then Return New StandardValuesCollection({})
        Dim gadget As ListGadget = propertyGridObject.GadgetLayoutItem.GetGadget()

        '----Get column from gadget, not from xtragrid
        If gadget.WinExplorerView1.DataSource IsNot Nothing And TypeOf (gadget.WinExplorerView1.DataSource) Is DataTable Then
            ' A view already bound to a DataTable supplies the names straight from that table,
            ' without reading the data range again.
            Dim dt As DataTable = TryCast(gadget.WinExplorerView1.DataSource, DataTable)
            ' DataColumnCollection rejects duplicate column names, so Distinct leaves the list
            ' unchanged here.
            Dim columns As String() = (From col In dt.Columns Select CType(col, DataColumn).ColumnName).Distinct().ToArray()
            Return New StandardValuesCollection(columns)
        Else
            ' The guard looks at _displayRange, while the read uses DataRange. An empty or
            ' whitespace-only display range gives an empty list without reading any data.
            If Not String.IsNullOrWhiteSpace(gadget._displayRange) Then
                ' Reads the gadget's data afresh on each dropdown opening, only to take the column
                ' names of the returned table.
                Dim dt As DataTable = gadget.ReadData(gadget.DataRange, False)
                Dim columns As String() = (From col In dt.Columns Select CType(col, DataColumn).ColumnName).Distinct().ToArray()
                Return New StandardValuesCollection(columns)
            Else
                Return New StandardValuesCollection({})
            End If
        End If


    End Function

End Class

Public Class ColumnNameNameConverter_ForTreeGadget
    Inherits StringConverter

    Public Overrides Function GetStandardValuesSupported(ByVal context As ITypeDescriptorContext) As Boolean
        Return True

    End Function

    Public Overrides Function GetStandardValuesExclusive(ByVal context As ITypeDescriptorContext) As Boolean
        Return False

    End Function

    ''' <summary>
    ''' Same flow as the list-gadget converter, with the TreeList as the bound source and the data
    ''' range as the fallback.
    ''' </summary>
    Public Overrides Function GetStandardValues(ByVal context As ITypeDescriptorContext) As TypeConverter.StandardValuesCollection
        Dim propertyGridObject As TreeGadgetLayoutItemProperties = TryCast(context.Instance, TreeGadgetLayoutItemProperties)
        If propertyGridObject Is Nothing Then Return New StandardValuesCollection({})
        Dim gadget As TreeGadget = propertyGridObject.GadgetLayoutItem.GetGadget()

        '----Get column from gadget, not from xtragrid
        If gadget.TreeList1.DataSource IsNot Nothing And TypeOf (gadget.TreeList1.DataSource) Is DataTable Then
            ' A tree bound to a DataTable lists that table's columns. Any other DataSource type,
            ' or none, falls through to reading the data range.
            Dim dt As DataTable = TryCast(gadget.TreeList1.DataSource, DataTable)
            Dim columns As String() = (From col In dt.Columns Select CType(col, DataColumn).ColumnName).Distinct().ToArray()
            Return New StandardValuesCollection(columns)
        Else
            ' Without a display range there is nothing to read, so the list is empty.
            If Not String.IsNullOrWhiteSpace(gadget._displayRange) Then
                Dim dt As DataTable = gadget.ReadData(gadget.DataRange, False)
                Dim columns As String() = (From col In dt.Columns Select CType(col, DataColumn).ColumnName).Distinct().ToArray()
                Return New StandardValuesCollection(columns)
            Else
                Return New StandardValuesCollection({})
            End If
        End If


    End Function
End Class

Public Class ColumnNameNameConverter_ForGridLVGadget
    Inherits StringConverter

    Public Overrides Function GetStandardValuesSupported(ByVal context As ITypeDescriptorContext) As Boolean
        Return True

    End Function

    Public Overrides Function GetStandardValuesExclusive(ByVal context As ITypeDescriptorContext) As Boolean
        Return False

    End Function

    ''' <summary>
    ''' Same flow again for the layout-view grid gadget, with LayoutView1 as the bound source that
    ''' is checked first.
    ''' </summary>
    Public Overrides Function GetStandardValues(ByVal context As ITypeDescriptorContext) As TypeConverter.StandardValuesCollection
        Dim propertyGridObject As GridLVGadgetLayoutItemProperties = TryCast(context.Instance, GridLVGadgetLayoutItemProperties)
        If propertyGridObject Is Nothing Then Return New StandardValuesCollection({})
        Dim gadget As GridLVGadget = propertyGridObject.GadgetLayoutItem.GetGadget()

        '----Get column from gadget, not from xtragrid
        If gadget.LayoutView1.DataSource IsNot Nothing And TypeOf (gadget.LayoutView1.DataSource) Is DataTable Then
            ' Column names come from the table bound to the layout view, when that source is a
            ' DataTable.
            Dim dt As DataTable = TryCast(gadget.LayoutView1.DataSource, DataTable)
            Dim columns As String() = (From col In dt.Columns Select CType(col, DataColumn).ColumnName).Distinct().ToArray()
            Return New StandardValuesCollection(columns)
        Else
            ' The fallback reads data only when the display range has non-whitespace text.
            ' Otherwise the dropdown is empty.
            If Not String.IsNullOrWhiteSpace(gadget._displayRange) Then
                Dim dt As DataTable = gadget.ReadData(gadget.DataRange, False)
                Dim columns As String() = (From col In dt.Columns Select CType(col, DataColumn).ColumnName).Distinct().ToArray()
                Return New StandardValuesCollection(columns)
            Else
                Return New StandardValuesCollection({})
            End If
        End If


    End Function
End Class
'-----------------------------------This for column name chart
Public Class ColumnNameNameConverter_ForChartGadget
    Inherits StringConverter

    Public Overrides Function GetStandardValuesSupported(ByVal context As ITypeDescriptorContext) As Boolean
        Return True

    End Function

    Public Overrides Function GetStandardValuesExclusive(ByVal context As ITypeDescriptorContext) As Boolean
        Return False

    End Function

    ''' <summary>
    ''' Chart gadgets have no bound-source shortcut here: column names always come from reading the
    ''' data range.
    ''' </summary>
    Public Overrides Function GetStandardValues(ByVal context As ITypeDescriptorContext) As TypeConverter.StandardValuesCollection
        Dim propertyGridObject As ChartGadgetLayoutItemProperties = TryCast(context.Instance, ChartGadgetLayoutItemProperties)
        ' An edited object that is not a chart wrapper ends in the outer Else with an empty list.
        If propertyGridObject IsNot Nothing Then
            Dim gadget As ChartGadget = propertyGridObject.GadgetLayoutItem.GetGadget()

            If Not String.IsNullOrWhiteSpace(gadget._displayRange) Then
                ' Every dropdown opening calls ReadData again, so the names offered follow the
                ' range's current contents.
                Dim dt As DataTable = gadget.ReadData(gadget.DataRange, False)
                Dim columns As String() = (From col In dt.Columns Select CType(col, DataColumn).ColumnName).Distinct().ToArray()
                Return New StandardValuesCollection(columns)
            Else
                Return New StandardValuesCollection({})
            End If
        Else
            Return New StandardValuesCollection({})
        End If
    End Function
End Class

Public Class ColumnNameNameConverter_ForTileGadget
    Inherits StringConverter

    Public Overrides Function GetStandardValuesSupported(ByVal context As ITypeDescriptorContext) As Boolean
        Return True

    End Function

    Public Overrides Function GetStandardValuesExclusive(ByVal context As ITypeDescriptorContext) As Boolean
        Return False

    End Function

    ''' <summary>
    ''' Tile gadgets follow the chart pattern. Names come only from reading the data range, and
    ''' there is an empty list for other wrapper types or a blank display range.
    ''' </summary>
    Public Overrides Function GetStandardValues(ByVal context As ITypeDescriptorContext) As TypeConverter.StandardValuesCollection
        Dim propertyGridObject As TileGadgetLayoutItemProperties = TryCast(context.Instance, TileGadgetLayoutItemProperties)
        If propertyGridObject IsNot Nothing Then
            Dim gadget As TileGadget = propertyGridObject.GadgetLayoutItem.GetGadget()

            ' Whitespace counts as blank here, so a range of spaces yields an empty list instead
            ' of a read attempt.
            If Not String.IsNullOrWhiteSpace(gadget._displayRange) Then
                ' The table returned by ReadData is used only for its column names, one entry per
                ' column, in column order.
                Dim dt As DataTable = gadget.ReadData(gadget.DataRange, False)
                Dim columns As String() = (From col In dt.Columns Select CType(col, DataColumn).ColumnName).Distinct().ToArray()
                Return New StandardValuesCollection(columns)
            Else
                Return New StandardValuesCollection({})
            End If
        Else
            Return New StandardValuesCollection({})
        End If
    End Function
End Class
