' Shows a dashboard gadget that colours the shapes of a shapefile map from a data table and lets
' the user act on map areas. Settings round-trip through SaveSettingsToXML and
' RestoreSettingFromXML. LoadGadget and RefreshGadget read the data, create the vector layer with
' a ShapefileLoader when needed, and set a HeatMapColorizer. The loader's FileLoaded handler
' caches the loaded shapes, so that PopulateDTtoShapes can copy data columns into each shape's
' attributes by matching the _shapeId attribute. Mouse and selection handlers turn the attributes
' of clicked or selected shapes into dictionaries for commands, captions and tool tips.
Imports velvatix.BO
Imports velvatix.DataAccess
Imports DevExpress.XtraEditors
Imports DevExpress.Map
Imports DevExpress.XtraMap
Imports velvatix.Helper
Imports DevExpress.Utils.Menu
Imports System.Windows.Forms
Imports DevExpress.XtraMap.Native
Imports velvatix.BO.Gadget
Imports System.IO
Imports DevExpress.LookAndFeel
Imports velvatix.UI.Extensions

Namespace Dashboard
''' <summary>
''' The Friend fields are the settings written by SaveSettingsToXML. _cachedShaped is kept only at
''' run time and is filled when a shapefile finishes loading.
''' </summary>
Public Class MapGadget
    Inherits UCGadget
    Friend _valueColumn As String = String.Empty
    Friend _header As String = String.Empty
    Friend _description As String = String.Empty
    Friend _rangeStopsFormat As String = String.Empty
    Friend _predefinedColorSchema As PredefinedColorSchema = Nothing
    Friend _toolTips As String = String.Empty
    Friend _mapFile As String = "Countries.shp"
    ''' <summary>
    ''' This names the shape attribute used as the key for each shape. Its value, as a string, is
    ''' handed to MapItemAttributeFactory to find that shape's data, and PopulateDTtoShapes stops
    ''' with a business-rule error when it is blank or missing from a shape.
    ''' </summary>
    Friend _shapeId As String = "SOV_A3"
    Friend _shapeValue As String = String.Empty
    Friend _shapeCaption As String = String.Empty
    ''' <summary>
    ''' RefreshGadget checks this flag and clears it. When it is True, the layer and loader are
    ''' rebuilt, so a new _mapFile only takes effect on the next refresh.
    ''' </summary>
    Friend _mapChanged As Boolean = False
    Dim _mapColorTable As List(Of HeatPoint)
    ''' <summary>
    ''' This stays Nothing until the first FileLoaded event, and while it is Nothing
    ''' PopulateDTtoShapes changes no shapes.
    ''' </summary>
    Dim _cachedShaped As List(Of MapItem)
    Public ReadOnly Property MapColorTable() As List(Of HeatPoint)
        Get
            ' The preset is built lazily on first read. This also covers a restore that leaves the
            ' field Nothing.
            If _mapColorTable Is Nothing Then
                _mapColorTable = HeatMapColorizer.BuildPresetHeatMap
            End If
            Return _mapColorTable
        End Get
    End Property
    Public Sub New(ByVal id As String)
        InitializeComponent()
        ' A blank id marks a new gadget and gets an id from the hash code of a fresh GUID, stored
        ' as text. For example, the id "42" gives the control name "G42".
        If String.IsNullOrWhiteSpace(id) Then
            _gadgetID = CStr(Guid.NewGuid.GetHashCode)
            _isNew = True
        Else
            _gadgetID = id
            _isNew = False
        End If
        Me.Name = String.Format("G{0}", _gadgetID)
        Me.BorderStyle = Windows.Forms.BorderStyle.None
        ' HTML text is enabled on the tool tip controller, so the tool tip patterns that
        ' PopulateDTtoShapes builds from _toolTips can contain HTML markup.
        MapControl1.ToolTipController = New DevExpress.Utils.ToolTipController With {.AllowHtmlText = True}
    End Sub
    Protected Overrides Function SaveSettingsToXML() As XElement
        ' The base settings element is extended with one child element per field. The enum is
        ' stored as its integer, and RestoreSettingFromXML casts it back.
        Dim result As XElement = MyBase.SaveSettingsToXML()
        result.SetElementValue("_valueColumn", _valueColumn)
        result.SetElementValue("_header", _header)
        result.SetElementValue("_description", _description)
        result.SetElementValue("_rangeStopsFormat", _rangeStopsFormat)
        result.SetElementValue("_shapeId", _shapeId)
        result.SetElementValue("_shapeValue", _shapeValue)
        result.SetElementValue("_shapeCaption", _shapeCaption)
        result.SetElementValue("_mapFile", _mapFile)
        result.SetElementValue("_toolTips", _toolTips)
        result.SetElementValue("_predefinedColorSchema", CInt(_predefinedColorSchema))

        ' XElement writes Double values culture-independently, which matches the InvariantCulture
        ' parsing on restore.
        result.SetElementValue("CenterPoint_Latitude", MapControl1.CenterPoint.Latitude)
        result.SetElementValue("CenterPoint_Longitude", MapControl1.CenterPoint.Longitude)
        result.SetElementValue("CenterPoint_IsEmpty", MapControl1.CenterPoint.IsEmpty)
        result.SetElementValue("ZoomLevel", MapControl1.ZoomLevel)
        ' The colour table is stored as a single string and read back with
        ' RestoreHeatPointsFromString.
        result.SetElementValue("MapColorTable", MapExtentions.SaveToString(MapColorTable))
        Return result
    End Function
    Protected Overrides Sub RestoreSettingFromXML(ByVal xmlStr As String)
        ' The base call runs first, because every read below comes from _settings. A missing
        ' element makes the Value extension return Nothing, and Nz is then given the literal that
        ' follows.
        MyBase.RestoreSettingFromXML(xmlStr)
        _valueColumn = Nz(_settings.Descendants("_valueColumn").Value, String.Empty)
        _header = Nz(_settings.Descendants("_header").Value, "Map Title")
        _description = Nz(_settings.Descendants("_description").Value, "Map Subtitle")
        _rangeStopsFormat = Nz(_settings.Descendants("_rangeStopsFormat").Value, "0, M")
        _shapeId = Nz(_settings.Descendants("_shapeId").Value, "SOV_A3")
        _shapeValue = Nz(_settings.Descendants("_shapeValue").Value, String.Empty)
        _shapeCaption = Nz(_settings.Descendants("_shapeCaption").Value, String.Empty)
        _mapFile = Nz(_settings.Descendants("_mapFile").Value, "Countries.shp")
        _toolTips = Nz(_settings.Descendants("_toolTips").Value, String.Empty)
        _predefinedColorSchema = CType(Nz(_settings.Descendants("_predefinedColorSchema").Value, CStr(0)).ToInteger, PredefinedColorSchema)
        ' The values are parsed with InvariantCulture so that a decimal point written on save is
        ' read the same way under any user culture.
        Dim latitude As Double = Double.Parse(Nz(_settings.Descendants("CenterPoint_Latitude").Value, "15"), System.Globalization.CultureInfo.InvariantCulture)
        Dim longitude As Double = Double.Parse(Nz(_settings.Descendants("CenterPoint_Longitude").Value, "106"), System.Globalization.CultureInfo.InvariantCulture)
        MapControl1.SetCenterPoint(New GeoPoint(latitude, longitude), True)
        MapControl1.ZoomLevel = Double.Parse(Nz(_settings.Descendants("ZoomLevel").Value, "5"), System.Globalization.CultureInfo.InvariantCulture)
        ' If this leaves _mapColorTable as Nothing, MapColorTable builds the preset the next time
        ' it is read.
        _mapColorTable = MapExtentions.RestoreHeatPointsFromString(Nz(_settings.Descendants("MapColorTable").Value, String.Empty))
    End Sub

    Public Overrides Sub LoadGadget()
        Try
            ' The cursor is reset after the Try block, so it returns to the arrow even when
            ' loading fails and the exception is only logged and reported.
            Me.Cursor = Cursors.WaitCursor
            MapControl1.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
            GadgetRootPanel.BorderStyle = _borderStyle
            Dim data As DataTable
            ' Data comes from ReadQDData only when no template is set and a _qdID exists.
            ' Otherwise it comes from the gadget's data range.
            If String.IsNullOrWhiteSpace(_template) AndAlso Not String.IsNullOrEmpty(_qdID) Then
                data = ReadQDData()
            Else
                data = ReadData(Me.DataRange, False)
            End If
            ' A layer is created only on the first load. Later loads reuse it, together with the
            ' shapes already cached from it.
            If MapControl1.Layers.Count = 0 Then
                Dim f As New VectorFileLayer
                MapControl1.Layers.Add(f)
                f.FileLoader = CreateShapefileLoader(data)
            End If
            If MapControl1.Layers.Count > 0 Then
                ' Right after a new loader is created, the cache may still be empty, and then this
                ' call does nothing. The FileLoaded handler applies the same data once the shapes
                ' arrive.
                PopulateDTtoShapes(data)
                Dim f As VectorFileLayer = CType(MapControl1.Layers(0), DevExpress.XtraMap.VectorFileLayer)
                Dim xmlDic = MyDashboard.MyDDB.GetDashboardVariables
                ' The colourizer is rebuilt on every load. This way the header and description
                ' pick up the current dashboard variable values through DecorateWithDictionary.
                f.Colorizer = New HeatMapColorizer(MapColorTable, _shapeValue, _rangeStopsFormat, _header.DecorateWithDictionary(xmlDic), _description.DecorateWithDictionary(xmlDic)) With {.ApproximateColors = True, .PredefinedColorSchema = _predefinedColorSchema}
            End If
        Catch ex As Exception
            TextLogger.Log(ex)
            SendMsg(ex)   'this is safesafesafe layer so no alert required
        End Try
        Me.Cursor = Cursors.Arrow
    End Sub


    Public Overrides Sub RefreshGadget()
        Try
            Me.Cursor = Cursors.WaitCursor
            ' The base refresh runs before the data is read again. The sequence after it mirrors
            ' LoadGadget, except that the layer is replaced only when _mapChanged is set.
            MyBase.RefreshGadget()
            Dim data As DataTable
            If String.IsNullOrWhiteSpace(_template) AndAlso Not String.IsNullOrEmpty(_qdID) Then
                data = ReadQDData()
            Else
                data = ReadData(Me.DataRange, False)
            End If
            If _mapChanged = True Then
                ' The flag is cleared before the rebuild. A failure while creating the loader is
                ' therefore not retried on the next refresh unless the flag is set again.
                _mapChanged = False
                MapControl1.Layers.Clear()
                Dim f As New VectorFileLayer
                MapControl1.Layers.Add(f)
                f.FileLoader = CreateShapefileLoader(data)
            End If
            If MapControl1.Layers.Count > 0 Then
                PopulateDTtoShapes(data)
                Dim f As VectorFileLayer = CType(MapControl1.Layers(0), DevExpress.XtraMap.VectorFileLayer)
                Dim xmlDic = MyDashboard.MyDDB.GetDashboardVariables
                f.Colorizer = New HeatMapColorizer(MapColorTable, _shapeValue, _rangeStopsFormat, _header.DecorateWithDictionary(xmlDic), _description.DecorateWithDictionary(xmlDic)) With {.ApproximateColors = True, .PredefinedColorSchema = _predefinedColorSchema}
            End If
        Catch ex As Exception
            TextLogger.Log(ex)
            SendMsg(ex)   'this is safesafesafe layer so no alert required
        End Try
        Me.Cursor = Cursors.Arrow
    End Sub

    'Wrote sepparated function to make it easy for following run time argument inject

    Private Function CreateShapefileLoader(data As DataTable) As ShapefileLoader
        Dim f As New ShapefileLoader()
        ' Both the geometry bytes and the attribute bytes are looked up by the same _mapFile name.
        Dim shpCodeBytes As Byte() = ShapeRepository.GetShape(_mapFile)
        Dim shpDataBytes As Byte() = ShapeRepository.GetShapeData(_mapFile)
        ' Only the geometry bytes decide whether loading is attempted.
        If shpCodeBytes IsNot Nothing Then
            ' The handler keeps the data table of this call; each load replaces the cache with the
            ' new shapes and reapplies that data. Any exception raised here is logged and reported
            ' inside the handler.
            AddHandler f.FileLoaded, Sub(sender As Object, e As FileLoadedEventArgs)
                                         Try
                                             _cachedShaped = New List(Of MapItem)
                                             _cachedShaped.AddRange(e.Shapes)
                                             PopulateDTtoShapes(data)
                                         Catch ex As Exception
                                             TextLogger.Log(ex)
                                             SendMsg(ex)
                                         End Try
                                     End Sub
            Dim stream As New MemoryStream(shpCodeBytes)
            Dim stream2 As New MemoryStream(shpDataBytes)
            f.LoadFromStream(stream, stream2)
        Else
            ' The loader is still returned and attached to the layer, but it holds no shapes, so
            ' the map stays empty.
            Me.AlertError("Shape files {0} not found neither in local shapefiles folder, nor database resource. Please copy shp and dbf files to ShapeFiles folder or upload them with command IMAGE", _mapFile)
        End If
        Return f
    End Function

    Private Sub PopulateDTtoShapes(data As DataTable)
        If String.IsNullOrWhiteSpace(_shapeId) Then
            ExceptionThower.BusinessRuleStop("You need to declare the ShapeId in the Map Gadget Setup. This is the name of the column, holding the id of each shape")
            Exit Sub
        End If
        ' The factory is built from the whole data table. For each shape key, it supplies the
        ' attributes to merge into that shape.
        Dim f As New MapItemAttributeFactory(data) 'This class is help to generate Map item attribute List 
        If _cachedShaped IsNot Nothing Then
            For Each shape As MapItem In _cachedShaped
                If shape.Attributes(_shapeId) IsNot Nothing Then
                    ' Every attribute value is compared as text, so numeric shape ids are matched
                    ' by their string form.
                    Dim shapeItemNumberString As String = shape.Attributes(_shapeId).Value.ToString
                    For Each attr In f.BuildMapItemAttributes(shapeItemNumberString)
                        ' When an attribute with the same name already exists, its value is
                        ' overwritten. Otherwise the attribute is appended. Repeated loads and
                        ' refreshes therefore update shapes in place instead of duplicating
                        ' attributes.
                        If shape.Attributes.Item(attr.Name) IsNot Nothing Then
                            shape.Attributes.Item(attr.Name).Value = attr.Value
                        Else
                            shape.Attributes.Add(attr) 'this is the new feature of ME that we can add attribute while running 
                        End If
                    Next
                    If Not String.IsNullOrWhiteSpace(_toolTips) Then
                        ' The tool tip is built after the merge, so its variables can refer to
                        ' both the shapefile's own attributes and the newly added data columns.
                        shape.ToolTipPattern = _toolTips.DecorateWithDictionary(MapExtentions.GetMapAreaDictionary(shape))
                    End If
                Else
                    ' The message points to the attribute file, derived by swapping the extension.
                    ' For example, "Countries.shp" becomes the full layout path of
                    ' "Countries.dbf".
                    ExceptionThower.BusinessRuleStop(SatResourceProxy.ResStr("Attribute {0} does not exist. Please check file {1} and findout the correct column of the map file"), _shapeId, FileRepository.FullLayoutFileName(_mapFile.Replace(".shp", ".dbf")))
                End If
            Next
        End If
    End Sub

    Private Sub MapControl1_DrawMapItem(ByVal sender As Object, ByVal e As DevExpress.XtraMap.DrawMapItemEventArgs) Handles MapControl1.DrawMapItem
        Try
            If String.IsNullOrEmpty(_shapeCaption) Then Exit Sub
            If _shapeCaption.GetBoxedVariables.Count > 0 Then 'If there is any variable in Caption, it means the caption texts are changeable. We need the new code for this 
                ' The cast succeeds only for shape draws, so other item kinds keep their default
                ' titles.
                Dim shape = TryCast(e, DevExpress.XtraMap.DrawMapShapeEventArgs)
                If Not shape Is Nothing Then
                    ' Titles are forced visible on the layer and drawn in black. Each title text
                    ' is resolved from that shape's own attribute dictionary.
                    shape.TitleColor = Color.Black
                    shape.Layer.ShapeTitlesVisibility = DevExpress.XtraMap.VisibilityMode.Visible
                    Dim dic = MapExtentions.GetMapAreaDictionary(shape.Item)
                    shape.ActualTitle = _shapeCaption.DecorateWithDictionary(dic)
                End If
            End If


        Catch ex As Exception

        End Try
    End Sub

#Region "Interaction"
    Private Sub MapControl1_MapItemClick(sender As Object, e As MouseEventArgs) Handles MapControl1.MouseClick
        ' Only the right button opens the menu. Hit information at the click point decides whether
        ' drill-down entries are offered.
        If e.Button = Windows.Forms.MouseButtons.Right Then
            Dim hit As MapHitInfo = MapControl1.CalcHitInfo(e.Location)
            AddDrillDownMenu(hit)
        End If
    End Sub
    Sub AddDrillDownMenu(hit As MapHitInfo)
        Try
            Dim popupMenu As New DXPopupMenu
            popupMenu.MenuViewType = DevExpress.Utils.Menu.MenuViewType.Menu
            ' Drill-down commands are added only when the click lands on a map path. The Color,
            ' Print and Properties entries are always added.
            If hit IsNot Nothing AndAlso hit.InMapPath Then
                Dim mapArea As MapPath = hit.MapPath
                Dim commands = DrillDownCommands
                If commands.Count > 0 Then
                    For Each cmd In commands
                        ' Commands without a UrlCommand are skipped, so they produce no menu
                        ' entry.
                        If Not String.IsNullOrEmpty(cmd.UrlCommand) Then
                            Dim caption As String
                            caption = cmd.Caption
                            ' A caption containing boxed variables is filled from the clicked
                            ' area's attributes. For example, a drill-down caption can show the
                            ' name of the region under the cursor.
                            If caption.GetBoxedVariables.Count > 0 Then
                                caption = caption.DecorateWithDictionary(MapExtentions.GetMapAreaDictionary(mapArea))
                            End If
                            Dim URLItem = New DXMenuItem(caption) 'cannot use caption directly
                            URLItem.Image = cmd.Image
                            popupMenu.Items.Add(URLItem)
                            ' The handler captures this iteration's cmd and mapArea. The
                            ' dictionary is built only when the item is clicked, so it reflects
                            ' the attribute values at that moment.
                            AddHandler URLItem.Click, Sub()
                                                          Try
                                                              Dim xmlDic = MapExtentions.GetMapAreaDictionary(mapArea)
                                                              PrepareAndRunCommand(cmd.UrlCommand, xmlDic)
                                                          Catch ex As Exception
                                                              MyDashboard.SendMsg(ex)
                                                          End Try
                                                      End Sub
                        End If
                    Next
                End If
            End If
            Dim colorOption = New DXMenuItem("Color")
            colorOption.Image = SatResourceProxy.ResImg("Color", Nothing)
            popupMenu.Items.Add(colorOption)
            AddHandler colorOption.Click, Sub()
                                              Try
                                                  ' The first layer's current colourizer is edited in
                                                  ' the properties dialog. It is then assigned back to
                                                  ' the layer, so that the changes are applied to the
                                                  ' map.
                                                  Dim filelayer As VectorFileLayer = CType(MapControl1.Layers(0), DevExpress.XtraMap.VectorFileLayer)
                                                  Dim s As Object = filelayer.Colorizer
                                                  PropertiesDialog.ShowPropertiesOf(s, "Map color table")
                                                  filelayer.Colorizer = CType(s, MapColorizer)
                                              Catch ex As Exception
                                                  MyDashboard.SendMsg(ex)
                                              End Try
                                          End Sub

            Dim printOption = New DXMenuItem("Print")
            printOption.Image = SatResourceProxy.ResImg("miniPrint", Nothing)
            popupMenu.Items.Add(printOption)
            AddHandler printOption.Click, Sub()
                                              Try
                                                  MapControl1.PrintControl()
                                              Catch ex As Exception
                                                  MyDashboard.SendMsg(ex)
                                              End Try
                                          End Sub
            Dim propertiesOption = New DXMenuItem("Properties")
            propertiesOption.Image = SatResourceProxy.ResImg("Properties", Nothing)
            ' BeginGroup places a separator above Properties in the menu.
            propertiesOption.BeginGroup = True
            popupMenu.Items.Add(propertiesOption)
            AddHandler propertiesOption.Click, Sub()
                                                   Try
                                                       PropertiesDialog.ShowPropertiesOf(MapControl1, "Map properties")
                                                   Catch ex As Exception
                                                       MyDashboard.SendMsg(ex)
                                                   End Try
                                               End Sub

            ' The menu is shown at the hit point, using a skin menu manager that follows the
            ' default look and feel.
            CType(popupMenu, DevExpress.Utils.Menu.IDXDropDownControl).Show(CType(New SkinMenuManager(DevExpress.LookAndFeel.UserLookAndFeel.Default), DevExpress.Utils.Menu.IDXMenuManager), MapControl1, hit.HitPoint)
        Catch ex As Exception
            Me.AlertError(ex)
        End Try
    End Sub

    Private Sub MapControl1_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles MapControl1.MouseDoubleClick
        Try
            Dim hit As MapHitInfo = MapControl1.CalcHitInfo(e.Location)
            ' Paths are checked before dots. A configured double-click command receives the area's
            ' attribute dictionary. With no command configured, the item itself is shown in the
            ' properties dialog.
            If hit.InMapPath Then
                If Not String.IsNullOrWhiteSpace(_doubleClickCommand) Then
                    Dim area = hit.MapPath
                    If area Is Nothing Then Exit Sub
                    Dim xmlDic = MapExtentions.GetMapAreaDictionary(area)
                    PrepareAndRunCommand(_doubleClickCommand, xmlDic)
                Else
                    PropertiesDialog.ShowPropertiesOf(hit.MapPath, "Properties")
                End If
            ElseIf hit.InMapDot Then
                If Not String.IsNullOrWhiteSpace(_doubleClickCommand) Then
                    Dim area = hit.MapDot
                    If area Is Nothing Then Exit Sub
                    Dim xmlDic = MapExtentions.GetMapAreaDictionary(area)
                    PrepareAndRunCommand(_doubleClickCommand, xmlDic)
                Else
                    PropertiesDialog.ShowPropertiesOf(hit.MapDot, "Properties")
                End If
            End If

        Catch ex As Exception
            Me.AlertError(ex)
        End Try
    End Sub

    Private Sub GridView1_RowCheckStateChanged(sender As Object, e As MapSelectionChangedEventArgs) Handles MapControl1.SelectionChanged
        ' An empty or missing selection runs no command.
        If e.Selection Is Nothing OrElse e.Selection.Count = 0 Then
        ElseIf Not String.IsNullOrWhiteSpace(_selectionChangedCommand) Then
            Dim selectionCmds As velvatixCmdArgs = velvatixCmdArgs.NewArgsFromURLLink(_selectionChangedCommand)
            Dim returnCmd = _selectionChangedCommand
            ' Each non-empty argument written in box brackets names an attribute. The bracketed
            ' text is replaced by that attribute's values from all selected MapItems, joined with
            ' "|". For example, "[Name]" with two selected shapes named A and B becomes "A|B".
            For Each str As String In selectionCmds.GetNonEmptyDictionary.Values
                If str.InsideBoxBracket Then
                    Dim replceStr As String = str.RemoveBoxBracket
                    Dim linksField As New List(Of String)
                    For Each r In e.Selection
                        If TypeOf r Is MapItem Then
                            Dim dic = MapExtentions.GetMapAreaDictionary(r)
                            If dic.ContainsKey(replceStr) Then
                                linksField.Add(dic(replceStr))
                            End If
                        End If
                    Next
                    ' When no selected item has the attribute, the bracketed token is left in the
                    ' command unchanged.
                    If linksField.Count > 0 Then
                        Dim s = String.Join("|", linksField.ToArray)
                        returnCmd = returnCmd.Replace(str, s)
                    End If
                End If
            Next

            ' The command runs with its placeholders already substituted, so no attribute
            ' dictionary is passed.
            PrepareAndRunCommand(returnCmd)
        End If
    End Sub

#End Region
End Class
End Namespace
