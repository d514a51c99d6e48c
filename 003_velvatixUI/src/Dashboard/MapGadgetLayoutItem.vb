' Hosts a map gadget in a dashboard layout and exposes its settings to a property grid. The layout
' item supplies the gadget's icon and caption and casts its hosted control to MapGadget. The
' properties wrapper reaches that gadget through the wrapped layout item. Most setters write
' straight into gadget fields, turning Nothing into an empty string. Template, DisplayRange and
' BorderStyle live on the layout item instead. Every gadget-backed accessor dereferences GetGadget
' directly, so a MapGadget must already be hosted before the grid reads or writes them.
Imports velvatix.Helper
Imports System.ComponentModel

Imports DevExpress.XtraCharts

Imports DevExpress.XtraEditors
Imports DevExpress.XtraLayout
Imports DevExpress.XtraPivotGrid
Imports DevExpress.Utils
Imports DevExpress.XtraBars.Docking2010
Imports velvatix.UI.Action
Imports DevExpress.XtraBars
Imports DevExpress.XtraBars.Customization
Imports DevExpress.XtraBars.Docking
Imports velvatix.UI.Layout

Namespace Dashboard

    Public Class MapGadgetLayoutItem
        Inherits GadgetLayoutItem
#Region "properties calling"
        ''' <summary>
        ''' TryCast yields Nothing when the hosted control is not a MapGadget, so callers receive
        ''' Nothing rather than an exception at this point.
        ''' </summary>
        Public Function GetGadget() As MapGadget
            Return TryCast(controlCore, MapGadget)
        End Function

#End Region

        ''' <summary>
        ''' Icon is taken from the localized image resources at 16 pixels.
        ''' </summary>
        Protected Overrides Function GetGadgetIcon() As System.Drawing.Image
            Return Localization.ResImg_DX("Miscellaneous/ViewOnWeb", 16)
        End Function

        ''' <summary>
        ''' Caption text is looked up through the resource proxy, so it follows the current
        ''' localization.
        ''' </summary>
        Protected Overrides Function GetGadgetName() As String
            Return SatResourceProxy.ResStr("Map Gadget")
        End Function

       
    End Class

    ''' <summary>
    ''' Wraps a MapGadgetLayoutItem for the property grid. Category names carry numeric prefixes
    ''' because the grid orders categories alphabetically; ".GadgetCode" begins with a dot, which
    ''' sorts before "1.Template", so that category appears first.
    ''' </summary>
    Public Class MapGadgetLayoutItemProperties
        Inherits BasePropertyGridObjectWrapper

#Region "Map Reference"

        ''' <summary>
        ''' Hidden from the grid because it only serves as the route every other property uses to
        ''' reach the gadget. It returns Nothing if the wrapped object is some other type.
        ''' </summary>
        <Browsable(False)> _
        Public ReadOnly Property GadgetLayoutItem() As MapGadgetLayoutItem
            Get
                Return TryCast(WrappedObject, MapGadgetLayoutItem)
            End Get
        End Property
#End Region


        <System.ComponentModel.Description("Gadget code is used to identify datasource. " & _
                                           "So another button gadget can explicitly point out which data is going to be processed. " & _
                                           "Ex. phoebus://Form?id=ABC&gadget=Grid1 -> send all data of gadget Grid1 to a new form ABC.")> _
        <CategoryAttribute(".GadgetCode")> _
        Public Property GadgetCode As String
            Get
                Return GadgetLayoutItem.GetGadget()._gadgetCode
            End Get
            Set(value As String)
                ' Nz turns Nothing into an empty string, so these gadget string fields never
                ' receive Nothing through the setters of this wrapper.
                GadgetLayoutItem.GetGadget()._gadgetCode = Nz(value, String.Empty)
            End Set
        End Property

#Region "Template"

        ''' <summary>
        ''' Template and DisplayRange are forwarded to the layout item unchanged, without Nz, so
        ''' Nothing can reach the layout item here.
        ''' </summary>
        <System.ComponentModel.TypeConverter(GetType(TemplateNameConverter))> _
        <System.ComponentModel.Description("The Gadget Template")> _
        <CategoryAttribute("1.Template")> _
        Public Property Template As String
            Get
                Return GadgetLayoutItem.Template
            End Get
            Set(value As String)
                GadgetLayoutItem.Template = value
            End Set
        End Property

        <CategoryAttribute("1.Template")> _
        <System.ComponentModel.Description("The Gadget Display range")> _
        <TypeConverter(GetType(TemplateNameRangeConverter))> _
        Public Property DisplayRange As String
            Get
                Return GadgetLayoutItem.DisplayRange
            End Get
            Set(value As String)
                GadgetLayoutItem.DisplayRange = value
            End Set
        End Property

        ''' <summary>
        ''' The attribute factory in this document finds a shape's row by the first column's
        ''' position, not by this column name. The first column must therefore hold the shape id
        ''' whatever name is set here.
        ''' </summary>
        <System.ComponentModel.Description("The ShapeId column is mandatory. " & _
                                           "It is used to identify a shape within the map. " & _
                                           "Base on this shapeId, the datatable provides other values for each shape. " & _
                                           "The first column of the datatable must contain the shapeid value")> _
        <CategoryAttribute("1.Template")> _
        <TypeConverter(GetType(TemplateNameRangeConverter))> _
        Public Property ShapeIdColumn As String
            Get
                Return GadgetLayoutItem.GetGadget()._shapeId
            End Get
            Set(value As String)
                GadgetLayoutItem.GetGadget()._shapeId = Nz(value, String.Empty)
            End Set
        End Property

        ''' <summary>
        ''' ShapeValueColumn and ShapeCaption share the range converter used for display ranges, so
        ''' their choices come from the same source as DisplayRange.
        ''' </summary>
        <CategoryAttribute("1.Template")> _
        <TypeConverter(GetType(TemplateNameRangeConverter))> _
        <System.ComponentModel.Description("If the data table have many value column. " & _
                                           "We can present any value column with the map. " & _
                                           "Select the column you want to show its data here")> _
        Public Property ShapeValueColumn As String
            Get
                Return GadgetLayoutItem.GetGadget()._shapeValue
            End Get
            Set(value As String)
                GadgetLayoutItem.GetGadget()._shapeValue = Nz(value, String.Empty)
            End Set
        End Property

        <CategoryAttribute("1.Template")> _
        <TypeConverter(GetType(TemplateNameRangeConverter))> _
        <System.ComponentModel.Description("If the data table have many value column. " & _
                     "We can present any value column with the map. " & _
                     "Select the column you want to show its data here")>
        Public Property ShapeCaption As String
            Get
                Return GadgetLayoutItem.GetGadget()._shapeCaption
            End Get
            Set(value As String)
                GadgetLayoutItem.GetGadget()._shapeCaption = Nz(value, String.Empty)
            End Set
        End Property

        <System.ComponentModel.Description("Each map contains 2 files. " & _
                     "one shape file (shp) and one data file (dbf). Both of them located in the Phoebus layout folder. " & _
                     "You can edit the dbf file with many free database tools. Google for it")> _
        <CategoryAttribute("1.Template")> _
        Public Property MapFile As String
            Get
                Return GadgetLayoutItem.GetGadget()._mapFile
            End Get
            Set(value As String)
                ' Normalizing first lets the comparison below treat Nothing and an empty string
                ' alike, and calling Equals on the current _mapFile requires that field to be
                ' non-Nothing.
                value = Nz(value, String.Empty)
                ' Equals is an ordinal, case-sensitive comparison. Assigning the same path again
                ' leaves _mapChanged untouched, but "Map.shp" replacing "map.shp" counts as a
                ' change. The flag is only ever set here, never cleared.
                If Not GadgetLayoutItem.GetGadget()._mapFile.Equals(value) Then
                    GadgetLayoutItem.GetGadget()._mapFile = value
                    GadgetLayoutItem.GetGadget()._mapChanged = True
                End If

            End Set
        End Property

#End Region

#Region "Appearance"

        <System.ComponentModel.Description("The Gadget title")> _
        <CategoryAttribute("2.Appearance")> _
        Public Property Title As String
            Get
                Return GadgetLayoutItem.GetGadget().Title
            End Get
            Set(value As String)
                GadgetLayoutItem.GetGadget().Title = Nz(value, String.Empty)
            End Set
        End Property

        <System.ComponentModel.Description("Map Title")> _
        <CategoryAttribute("2.Appearance")> _
        Public Property Header As String
            Get
                Return GadgetLayoutItem.GetGadget()._header
            End Get
            Set(value As String)
                GadgetLayoutItem.GetGadget()._header = Nz(value, String.Empty)
            End Set
        End Property

        <System.ComponentModel.Description("Map subtitle")> _
        <CategoryAttribute("2.Appearance")> _
        Public Property Description As String
            Get
                Return GadgetLayoutItem.GetGadget()._description
            End Get
            Set(value As String)
                GadgetLayoutItem.GetGadget()._description = Nz(value, String.Empty)
            End Set
        End Property

        <System.ComponentModel.Description("Format the value of the scale. " & _
                                          "Ex: #,##0, million")> _
        <System.ComponentModel.Category("2.Appearance")> _
        Public Property RangeStopsFormat As String
            Get
                Return GadgetLayoutItem.GetGadget()._rangeStopsFormat
            End Get
            Set(value As String)
                GadgetLayoutItem.GetGadget()._rangeStopsFormat = Nz(value, String.Empty)
            End Set
        End Property

        
        <CategoryAttribute("2.Appearance")> _
        <System.ComponentModel.Description("ToolTips (Html). Appear when user hover his mouse over the map")> _
        Public Property ToolTips As String
            Get
                Return GadgetLayoutItem.GetGadget()._toolTips
            End Get
            Set(value As String)
                GadgetLayoutItem.GetGadget()._toolTips = Nz(value, String.Empty)
            End Set
        End Property

        ''' <summary>
        ''' Assigned without Nz because it is an enum value. When a schema is chosen, the
        ''' description states the color table is ignored.
        ''' </summary>
        <CategoryAttribute("2.Appearance")> _
        <System.ComponentModel.Description("Predefined Map color schema. " & _
                     "If you are using predefined schema. Phoebus ignore MapColorTable setting")> _
        Public Property PredefinedColorSchema As DevExpress.XtraMap.PredefinedColorSchema
            Get
                Return GadgetLayoutItem.GetGadget()._predefinedColorSchema
            End Get
            Set(value As DevExpress.XtraMap.PredefinedColorSchema)
                GadgetLayoutItem.GetGadget()._predefinedColorSchema = value
            End Set
        End Property

        ''' <summary>
        ''' Read-only, so the grid cannot replace the list. Any edits go to whatever list object the
        ''' gadget returns.
        ''' </summary>
        <CategoryAttribute("2.Appearance")> _
        <System.ComponentModel.Description("Map color table. " & _
               "If you are using any PredefinedColorSchema. " & _
               "No need to maintain the color table here")> _
        Public ReadOnly Property MapColorTable As List(Of HeatPoint)
            Get
                Return GadgetLayoutItem.GetGadget().MapColorTable
            End Get
        End Property

        ''' <summary>
        ''' DefaultValue lets the grid show NoBorder as the default and restore it on reset. The
        ''' value itself is stored on the layout item, not the gadget.
        ''' </summary>
        <DefaultValue(DevExpress.XtraEditors.Controls.BorderStyles.NoBorder)> _
        <System.ComponentModel.Description("The Gadget border")> _
        <CategoryAttribute("2.Appearance")> _
        Public Property BorderStyle As DevExpress.XtraEditors.Controls.BorderStyles
            Get
                Return GadgetLayoutItem.BorderStyle
            End Get
            Set(value As DevExpress.XtraEditors.Controls.BorderStyles)
                GadgetLayoutItem.BorderStyle = value
            End Set
        End Property

#End Region


#Region "Commands"

        ''' <summary>
        ''' The command strings are stored as-is apart from Nz. This wrapper only keeps them and
        ''' does not run them.
        ''' </summary>
        <System.ComponentModel.Description("Phoebus command, run when user select a shape")> _
        <CategoryAttribute("4. Commands")> _
        Public Property SelectionChangedCommand As String
            Get
                Return GadgetLayoutItem.GetGadget()._selectionChangedCommand
            End Get
            Set(value As String)
                GadgetLayoutItem.GetGadget()._selectionChangedCommand = Nz(value, String.Empty)
            End Set
        End Property

        <System.ComponentModel.Description("Phoebus command, run when user double click a shape")> _
        <CategoryAttribute("4. Commands")> _
        Public Property DoubleClickCommand As String
            Get
                Return GadgetLayoutItem.GetGadget()._doubleClickCommand
            End Get
            Set(value As String)
                GadgetLayoutItem.GetGadget()._doubleClickCommand = Nz(value, String.Empty)
            End Set
        End Property

        ''' <summary>
        ''' Read-only like MapColorTable: entries are edited inside the list the gadget returns,
        ''' never by assigning a new list.
        ''' </summary>
        <System.ComponentModel.Description("Phoebus command, run when user right click")> _
        <CategoryAttribute("4. Commands")> _
        Public ReadOnly Property DrillDownCommands As List(Of velvatix.BO.Gadget.ContextMenuURLCommand)
            Get
                Return GadgetLayoutItem.GetGadget().DrillDownCommands
            End Get
        End Property
#End Region


#Region "Map Control"

        <CategoryAttribute("9.Map Control")>
        Public ReadOnly Property Map As DevExpress.XtraMap.MapControl
            Get

                ' The null-conditional covers only the layout item. If the wrapped object is the
                ' wrong type, Map returns Nothing, but if the item exists without a MapGadget, the
                ' call on GetGadget's result still fails.
                Return GadgetLayoutItem?.GetGadget().MapControl1
            End Get

        End Property
#End Region
        ''' <summary>
        ''' Returns a fresh wrapper without copying anything from this instance, including the
        ''' wrapped object.
        ''' </summary>
        Public Overrides Function Clone() As BasePropertyGridObjectWrapper
            Return New MapGadgetLayoutItemProperties()
        End Function

    End Class
End Namespace
