Imports System.Drawing.Imaging
Imports System.Runtime.CompilerServices
Imports DevExpress.XtraEditors

Namespace Extensions
    ''' <summary>Tiles from tile infos, and tile / tile control layouts kept as XML (elements, size, colours, images).</summary>
    Public Module TileControlExtentions

        ''' <summary>Fills the tile control with one group per tile group and one tile per info.</summary>
        Public Sub PopulateTiles(tc As TileControl, tiles As List(Of Apps.TileInfo))
            ' BeginUpdate/EndUpdate bracket the rebuild so the control is not redrawn for every
            ' added tile. Clearing Groups first makes each call replace the whole set instead of
            ' appending to it.
            tc.BeginUpdate()
            tc.Groups.Clear()
            ' GroupBy keeps the order in which each TileGroup key first appears, so infos in
            ' groups A, B, A give group A with two tiles, then group B.
            For Each grp In tiles.GroupBy(Function(t) t.TileGroup)
                Dim g As New TileGroup With {.Name = grp.Key, .Text = grp.Key}
                For Each info In grp
                    ' Name takes the info's Id, which RestoreLayoutFromString later matches on;
                    ' Tag keeps the whole info for whoever handles the tile.
                    Dim item As New TileItem With {.Name = info.Id, .Tag = info, .ItemSize = info.TileSize}
                    ' The first element always holds the ResStr text and the image; TextA1 and
                    ' TextB1 add corner elements only when they are non-empty.
                    item.Elements.Add(New TileItemElement With {.Text = SatResourceProxy.ResStr(info.Text), .Image = info.Image})
                    If Not String.IsNullOrEmpty(info.TextA1) Then item.Elements.Add(New TileItemElement With {.Text = info.TextA1, .TextAlignment = TileItemContentAlignment.TopLeft})
                    If Not String.IsNullOrEmpty(info.TextB1) Then item.Elements.Add(New TileItemElement With {.Text = info.TextB1, .TextAlignment = TileItemContentAlignment.BottomLeft})
                    ' An empty colour leaves the appearance's existing colour in place.
                    If Not info.BackColor.IsEmpty Then item.AppearanceItem.Normal.BackColor = info.BackColor
                    If Not info.ForeColor.IsEmpty Then item.AppearanceItem.Normal.ForeColor = info.ForeColor
                    g.Items.Add(item)
                Next
                tc.Groups.Add(g)
            Next
            tc.EndUpdate()
        End Sub

        ''' <summary>
        ''' Text and both alignments are attributes. The image, when there is one, is the element's
        ''' text value as base64 PNG; otherwise the value is empty.
        ''' </summary>
        Private Function ElementXml(e As TileItemElement) As XElement
            Return New XElement("element", New XAttribute("Text", If(e.Text, "")), New XAttribute("TextAlignment", e.TextAlignment.ToString()),
                New XAttribute("ImageAlignment", e.ImageAlignment.ToString()), If(e.Image Is Nothing, "", e.Image.ToBase64String(ImageFormat.Png)))
        End Function

        Private Function ElementFromXml(x As XElement) As TileItemElement
            Dim e As New TileItemElement With {.Text = CStr(x.@Text)}
            ' TryParse keeps the default alignment when the attribute is missing or not a member
            ' name, so such a value does not throw.
            [Enum].TryParse(CStr(x.@TextAlignment), e.TextAlignment)
            [Enum].TryParse(CStr(x.@ImageAlignment), e.ImageAlignment)
            ' An empty value marks an element that had no image.
            If Not String.IsNullOrEmpty(x.Value) Then e.Image = x.Value.ToImg()
            Return e
        End Function

        ''' <summary>A tile as XML: its group, size, colours and elements.</summary>
        <Extension()>
        Public Function SaveTileItemToXML(item As TileItem, group As String) As XElement
            ' Colours go through ColorTranslator.ToHtml and are read back with FromHtml in
            ' RestoreTileItemFromXML. Elements are written in their current order.
            Return New XElement("tile", New XAttribute("Group", If(group, "")), New XAttribute("Name", If(item.Name, "")), New XAttribute("ItemSize", item.ItemSize.ToString()),
                New XAttribute("BackColor", ColorTranslator.ToHtml(item.AppearanceItem.Normal.BackColor)), New XAttribute("ForeColor", ColorTranslator.ToHtml(item.AppearanceItem.Normal.ForeColor)),
                item.Elements.Select(AddressOf ElementXml))
        End Function

        <Extension()>
        Public Function RestoreTileItemFromXML(x As XElement, item As TileItem) As TileItem
            ' A Nothing item makes a new TileItem. A Nothing element returns the item as it is.
            If item Is Nothing Then item = New TileItem
            If x Is Nothing Then Return item
            item.Name = CStr(x.@Name)
            Dim size As TileItemSize
            ' A size that does not parse leaves the item's current size.
            If [Enum].TryParse(CStr(x.@ItemSize), size) Then item.ItemSize = size
            If Not String.IsNullOrEmpty(x.@BackColor) Then item.AppearanceItem.Normal.BackColor = ColorTranslator.FromHtml(x.@BackColor)
            If Not String.IsNullOrEmpty(x.@ForeColor) Then item.AppearanceItem.Normal.ForeColor = ColorTranslator.FromHtml(x.@ForeColor)
            ' The elements are replaced wholesale, not merged, so the restored tile has exactly
            ' the saved elements in saved order.
            item.Elements.Clear()
            For Each e In x.Elements("element")
                item.Elements.Add(ElementFromXml(e))
            Next
            Return item
        End Function

        ''' <summary>Sets a home tile from its XML (as saved by SaveTileItemToXML).</summary>
        Public Sub RestoreTileFromXML(tile As DevExpress.XtraBars.Docking2010.Views.WindowsUI.Tile, x As XElement, tag As Object)
            ' Passing Nothing builds a throwaway TileItem only to read the XML. Its elements, size
            ' and colours are then copied onto the home tile.
            Dim item = x.RestoreTileItemFromXML(Nothing)
            ' Clearing first keeps a repeated restore from doubling the elements.
            tile.Elements.Clear()
            For Each e In item.Elements
                tile.Elements.Add(e)
            Next
            tile.Properties.ItemSize = item.ItemSize
            tile.Appearances.Normal.BackColor = item.AppearanceItem.Normal.BackColor
            tile.Appearances.Normal.ForeColor = item.AppearanceItem.Normal.ForeColor
            ' A Nothing tag keeps whatever Tag the tile already has.
            If tag IsNot Nothing Then tile.Tag = tag
        End Sub

        ''' <summary>The tile control's arrangement: per group, the order and size of its tiles by name.</summary>
        <Extension()>
        Public Function SaveLayoutToString(tc As TileControl) As String
            ' Only group names, item names and sizes are stored, not texts, colours or images.
            ' RestoreLayoutFromString only reorders and resizes tiles that already exist in the
            ' control.
            Return New XElement("tiles", tc.Groups.Select(Function(g) New XElement("group", New XAttribute("Name", If(g.Name, "")),
                g.Items.Select(Function(i) New XElement("item", New XAttribute("Name", If(i.Name, "")), New XAttribute("ItemSize", i.ItemSize.ToString())))))).ToString()
        End Function

        <Extension()>
        Public Sub RestoreLayoutFromString(tc As TileControl, text As String)
            If String.IsNullOrWhiteSpace(text) Then Return
            Dim x = XElement.Parse(text)
            For Each gx In x.Elements("group")
                ' Groups in the text that the control lacks are skipped. Groups the text does not
                ' mention are left untouched.
                Dim g = tc.Groups.FirstOrDefault(Function(gg) gg.Name = CStr(gx.@Name))
                If g Is Nothing Then Continue For
                Dim order = gx.Elements("item").Select(Function(e) CStr(e.@Name)).ToList()
                ' The sort key is the item's position in the saved order, and unlisted items get
                ' Integer.MaxValue. OrderBy is stable, so unlisted items go last in their current
                ' order: saved [b, a] with items a, b, c gives b, a, c.
                Dim items = g.Items.OrderBy(Function(i) If(order.IndexOf(i.Name) < 0, Integer.MaxValue, order.IndexOf(i.Name))).ToList()
                For Each ix In gx.Elements("item")
                    ' Saved names not found in the group are ignored. An unparsable size leaves
                    ' the item's size unchanged.
                    Dim it = items.FirstOrDefault(Function(i) i.Name = CStr(ix.@Name))
                    Dim size As TileItemSize
                    If it IsNot Nothing AndAlso [Enum].TryParse(CStr(ix.@ItemSize), size) Then it.ItemSize = size
                Next
                ' The sorted list still holds every item, so clearing and re-adding changes only
                ' the order, never the set.
                g.Items.Clear()
                For Each it In items
                    g.Items.Add(it)
                Next
            Next
            tc.Refresh()
        End Sub
    End Module
End Namespace
