' Builds a fixed catalogue of start-screen tiles as an XML tree of tile_group elements that hold
' tile elements. It turns that tree into a flat list of TileInfo objects and adjusts a DevExpress
' TileContainer so that only tiles allowed by the serial info's module list and the user's
' permissions are shown. GetBuiltInApps_TileInfos is the entry point for the catalogue, and
' GetBuiltInApps is rebuilt on every call, so no tree is cached between calls. ApplySecurity works
' on tiles already placed in a container and finds each tile's TileInfo through the item's Tag.
' Merge2TileInfoList appends tiles from a second source to an existing list without duplicating
' tiles already present.
Imports System.Xml.Linq
Imports Csla
Imports velvatix.BO.Apps

Namespace Apps

    ''' <summary>
    ''' The class has only Shared members and no fields, so its methods share no state and can be
    ''' called in any order.
    ''' </summary>
    Public Class APPS_Model

        ''' <summary>
        ''' Returns a new root named tiles with three tile_group children. Each tile keeps its
        ''' settings as attributes (Source, Code, TextB1, BackColor, Image, and an optional TileSize
        ''' and Base) and as child elements (Command, and an optional SecurityKey and frames). A
        ''' TileSize set on a group is only a fallback, applied later to tiles that leave their own
        ''' size unset.
        ''' </summary>
        Private Shared Function GetBuiltInApps() As XElement
            Dim root = New XElement("tiles")

            ' The first group is marked Small, so any tile in it that sets no TileSize of its own
            ' gets Small when the list is built.
            Dim temp = New XElement("tile_group")            '-----------------------Accounting and Admin
            temp.Add(New XAttribute("TileGroup", "Phoebus built-in application"))
            temp.Add(New XAttribute("TileSize", "Small"))

            ' ApplySecurity hides tiles whose Source is Module unless their Code appears in the
            ' serialized module list, so Code must match that list's entries exactly.
            Dim temp2 = New XElement("tile")           '----?----LA
            temp2.Add(New XAttribute("Source", "Module"))
            temp2.Add(New XAttribute("Code", "LA"))
            temp2.Add(New XAttribute("TextB1", "LA"))
            temp2.Add(New XAttribute("BackColor", "Orange"))
            temp2.Add(New XAttribute("Image", "Accounting"))
            temp2.Add(New XElement("SecurityKey", "velvatix.BO.LA"))
            temp2.Add(New XElement("Command", "LA"))

            ' The frames child holds one frame with an Image attribute and empty content. Tiles
            ' built without this line simply have no frames element.
            temp2.Add(New XElement("frames", New XElement("frame", New XAttribute("Image", "LA"), "")))

            temp.Add(temp2)


            temp2 = New XElement("tile")               '----?----FA
            temp2.Add(New XAttribute("Source", "Module"))
            temp2.Add(New XAttribute("Code", "FA"))
            temp2.Add(New XAttribute("TextB1", "FA"))
            temp2.Add(New XAttribute("BackColor", "Blue"))
            temp2.Add(New XAttribute("Image", "FixedAsset"))
            temp2.Add(New XElement("Command", "FA"))
            temp2.Add(New XElement("SecurityKey", "velvatix.BO.FA"))

            temp2.Add(New XElement("frames", New XElement("frame", New XAttribute("Image", "FA"), "")))

            temp.Add(temp2)


            temp2 = New XElement("tile")                '----?----IC
            temp2.Add(New XAttribute("Source", "Module"))
            temp2.Add(New XAttribute("Code", "IC"))
            temp2.Add(New XAttribute("TextB1", "IC"))
            temp2.Add(New XAttribute("BackColor", "Green"))
            temp2.Add(New XAttribute("Image", "Inventory"))
            temp2.Add(New XElement("Command", "IC"))
            temp2.Add(New XElement("SecurityKey", "velvatix.BO.IC"))

            temp2.Add(New XElement("frames", New XElement("frame", New XAttribute("Image", "IC"), "")))

            temp.Add(temp2)

            temp2 = New XElement("tile")                       '----?----PO
            temp2.Add(New XAttribute("Source", "Module"))
            temp2.Add(New XAttribute("Code", "PO"))
            temp2.Add(New XAttribute("TextB1", "PO"))
            temp2.Add(New XAttribute("BackColor", "LightGray"))
            temp2.Add(New XAttribute("Image", "Purchase"))
            temp2.Add(New XElement("Command", "PO"))
            temp2.Add(New XElement("SecurityKey", "velvatix.BO.PO"))

            temp2.Add(New XElement("frames", New XElement("frame", New XAttribute("Image", "PO"), "")))

            temp.Add(temp2)

            temp2 = New XElement("tile")                               '----?----SO
            temp2.Add(New XAttribute("Source", "Module"))
            temp2.Add(New XAttribute("Code", "SO"))
            temp2.Add(New XAttribute("TextB1", "SO"))
            temp2.Add(New XAttribute("BackColor", "Gray"))
            temp2.Add(New XAttribute("Image", "Sales"))
            temp2.Add(New XElement("Command", "SO"))
            temp2.Add(New XElement("SecurityKey", "velvatix.BO.SO"))

            temp2.Add(New XElement("frames", New XElement("frame", New XAttribute("Image", "SO"), "")))

            temp.Add(temp2)

            ' Here the label TextB1 (PCM) differs from Code (CM). The module check matches by
            ' Code, so changing the label does not change visibility.
            temp2 = New XElement("tile")
            temp2.Add(New XAttribute("Source", "Module"))
            temp2.Add(New XAttribute("Code", "CM"))
            temp2.Add(New XAttribute("TextB1", "PCM"))
            temp2.Add(New XAttribute("BackColor", "LightGray"))
            temp2.Add(New XAttribute("Image", "Project"))
            temp2.Add(New XElement("Command", "CM"))
            temp2.Add(New XElement("SecurityKey", "velvatix.BO.CM"))

            temp2.Add(New XElement("frames", New XElement("frame", New XAttribute("Image", "CM"), "")))

            temp.Add(temp2)

            ' Unlike the tiles before it, HR and the AM tile after it set TileSize themselves and
            ' have no frames element.
            temp2 = New XElement("tile")               '----?----HR
            temp2.Add(New XAttribute("Source", "Module"))
            temp2.Add(New XAttribute("Code", "HR"))
            temp2.Add(New XAttribute("TextB1", "HR"))
            temp2.Add(New XAttribute("BackColor", "LightGray"))
            temp2.Add(New XAttribute("Image", "HumanResource"))
            temp2.Add(New XAttribute("TileSize", "Small"))
            temp2.Add(New XElement("Command", "HR"))
            temp2.Add(New XElement("SecurityKey", "velvatix.BO.HR"))

            temp.Add(temp2)

            ' The module check uses Code AM, while the permission check uses SecurityKey
            ' velvatix.BO.EAM. Each identifier must be kept in step with its own list separately.
            temp2 = New XElement("tile")               '----?----EAM
            temp2.Add(New XAttribute("Source", "Module"))
            temp2.Add(New XAttribute("Code", "AM"))
            temp2.Add(New XAttribute("TextB1", "EAM"))
            temp2.Add(New XAttribute("BackColor", "Gray"))
            temp2.Add(New XAttribute("Image", "AssetManagement"))
            temp2.Add(New XAttribute("TileSize", "Small"))
            temp2.Add(New XElement("Command", "AM"))
            temp2.Add(New XElement("SecurityKey", "velvatix.BO.EAM"))

            temp.Add(temp2)

            root.Add(temp)

            '-------------END Accounting Module

            temp = New XElement("tile_group")                    '-----------------------------------Dashboards
            ' This group has no TileSize, so the fallback becomes Medium. All three of its tiles
            ' set Medium explicitly anyway.
            temp.Add(New XAttribute("TileGroup", "Dashboard"))

            temp2 = New XElement("tile")                  '-----?-----First Dashboard gadget
            temp2.Add(New XAttribute("Source", "SYS"))
            temp2.Add(New XAttribute("Code", "Dashboards"))
            temp2.Add(New XAttribute("TextB1", "Dashboard"))
            temp2.Add(New XAttribute("BackColor", "DarkGray"))
            temp2.Add(New XAttribute("Image", "Dashboards"))
            temp2.Add(New XAttribute("TileSize", "Medium"))
            ' The Command here is a URI-like string rather than a plain code, and it is stored as
            ' element text without any parsing in this class.
            temp2.Add(New XElement("Command", "phoebus://DDBL?v45=1"))
            temp2.Add(New XElement("SecurityKey", "velvatix.BO.Gadget.DDB"))
            temp.Add(temp2)

            ' The Forms tile has no SecurityKey element, so whatever TileInfo holds for a missing
            ' key is what ApplySecurity passes to isPermited.
            temp2 = New XElement("tile")                         '-----?----Forms
            temp2.Add(New XAttribute("Source", "SYS"))
            temp2.Add(New XAttribute("Code", "Forms"))
            temp2.Add(New XAttribute("TextB1", "Forms"))
            temp2.Add(New XAttribute("BackColor", "DarkGray"))
            temp2.Add(New XAttribute("Image", "Forms"))
            temp2.Add(New XAttribute("TileSize", "Medium"))
            temp2.Add(New XElement("Command", "phoebus://FORMS?v45=1"))
            temp.Add(temp2)

            temp2 = New XElement("tile")                                 '---?---WK
            temp2.Add(New XAttribute("Source", "SYS"))
            temp2.Add(New XAttribute("Code", "Workflow"))
            temp2.Add(New XAttribute("TextB1", "WF"))
            temp2.Add(New XAttribute("BackColor", "DarkGray"))
            temp2.Add(New XAttribute("Image", "Workflows"))
            temp2.Add(New XAttribute("TileSize", "Medium"))
            temp2.Add(New XElement("Command", "phoebus://WFTQ?v45=1"))
            temp2.Add(New XElement("SecurityKey", "velvatix.BO.WF"))
            ' The frames markup is added as an XComment node, not as elements, so this tile ends
            ' up with no frames child element.
            temp2.Add(New XComment(" frames>" & vbLf &
                                   "                                   <frame Image=""WF""></frame>" & vbLf &
                                   "                               </frames> !> "))

            temp.Add(temp2)
            root.Add(temp)

            '-------------END Dashboards

            temp = New XElement("tile_group")                           '---------------------------Settings
            ' The Settings group also has no TileSize, so its Medium fallback is overridden by the
            ' Small that each of its tiles sets.
            temp.Add(New XAttribute("TileGroup", "Settings"))
            temp.Add(New XAttribute("_developerId", "SPC Technology"))

            temp2 = New XElement("tile")
            temp2.Add(New XAttribute("Source", "SYS"))
            ' Only the Skin, IMAGE and Language tiles carry a Base attribute (UCBase); the PS tile
            ' in the same group does not.
            temp2.Add(New XAttribute("Base", "UCBase"))
            temp2.Add(New XAttribute("Code", "Skin"))
            temp2.Add(New XAttribute("TextB1", "Skin"))
            temp2.Add(New XAttribute("BackColor", "Gray"))
            temp2.Add(New XAttribute("TileSize", "Small"))
            temp2.Add(New XElement("Command", "Skin"))
            ' This frame adds a _notes attribute next to Image; it is plain text stored in the
            ' XML.
            temp2.Add(New XElement("frames",
                                   New XElement("frame", New XAttribute("Image", "Skin"),
                                                New XAttribute("_notes", "Customize your Phoebus"),
                                                "")))

            temp.Add(temp2)

            temp2 = New XElement("tile")             '-----?-----Images
            temp2.Add(New XAttribute("Source", "SYS"))
            temp2.Add(New XAttribute("Base", "UCBase"))
            temp2.Add(New XAttribute("Code", "IMAGE"))
            temp2.Add(New XAttribute("TextB1", "Picture"))
            temp2.Add(New XAttribute("Image", "Pictures"))
            temp2.Add(New XAttribute("BackColor", "LightGray"))
            temp2.Add(New XAttribute("TileSize", "Small"))
            temp2.Add(New XElement("Command", "Image?v45=1"))
            temp2.Add(New XElement("frames",
                                   New XElement("frame", New XAttribute("Image", "Pictures"),
                                                New XAttribute("_notes", "Images for Phoebus"),
                                                "")))
            temp.Add(temp2)

            temp2 = New XElement("tile")              '-----?-----Languages
            temp2.Add(New XAttribute("Source", "SYS"))
            temp2.Add(New XAttribute("Base", "UCBase"))
            temp2.Add(New XAttribute("Code", "Language"))
            temp2.Add(New XAttribute("TextB1", "Language"))
            temp2.Add(New XAttribute("BackColor", "Gray"))
            temp2.Add(New XAttribute("TileSize", "Small"))
            temp2.Add(New XElement("Command", "Language"))
            temp2.Add(New XElement("frames",
                                   New XElement("frame", New XAttribute("Image", "Language"),
                                                New XAttribute("_notes", "Many languages available"),
                                                "")))

            temp.Add(temp2)

            temp2 = New XElement("tile")                               '----?----Permission
            temp2.Add(New XAttribute("Source", "SYS"))
            temp2.Add(New XAttribute("Code", "PS"))
            temp2.Add(New XAttribute("TextB1", "PS"))
            temp2.Add(New XAttribute("BackColor", "Gray"))
            temp2.Add(New XAttribute("Image", "Security"))
            temp2.Add(New XAttribute("TileSize", "Small"))
            temp2.Add(New XElement("Command", "PS"))
            ' This SecurityKey does not use the velvatix.BO prefix that the module tiles use, and
            ' isPermited receives it unchanged.
            temp2.Add(New XElement("SecurityKey", "velvatix.UsrMan"))

            temp.Add(temp2)

            root.Add(temp)

            ' The root is returned unattached, and each call builds a new tree, so changes a
            ' caller makes affect only its own copy.
            Return root


        End Function

        ''' <summary>
        ''' Flattens the tree into TileInfo objects in document order, group by group, and fills
        ''' each tile's TileGroup and TileSize from its group when the tile leaves them unset.
        ''' </summary>
        Public Shared Function GetBuiltInApps_TileInfos() As List(Of TileInfo)
            Dim list As New List(Of TileInfo)
            ' Descendants is called with an empty namespace to match the unqualified names built
            ' above. Because tile_group elements are not nested, each group is visited once.
            For Each tileGroup In GetBuiltInApps.Descendants(XName.Get("tile_group", ""))
                Dim tgText = velvatix.Helper.StrUtilities.DNz(tileGroup.@TileGroup, String.Empty)
                Dim tgSize As DevExpress.XtraEditors.TileItemSize = Nothing
                ' When the group's TileSize comes back empty through DNz, Medium is used.
                ' Otherwise the text is parsed case-insensitively, so "small" and "Small" both
                ' match, and a name that is not a TileItemSize member makes Enum.Parse throw.
                If velvatix.Helper.StrUtilities.DNz(tileGroup.@TileSize, String.Empty) = String.Empty Then
                    tgSize = DevExpress.XtraEditors.TileItemSize.Medium
                Else
                    tgSize = [Enum].Parse(GetType(DevExpress.XtraEditors.TileItemSize), tileGroup.@TileSize, True)
                End If

                ' Descendants would find tile elements at any depth, but the catalogue places them
                ' only directly under a group.
                For Each a In tileGroup.Descendants(XName.Get("tile", ""))
                    Dim ati As TileInfo = TileInfo.NewTileInfo(a)
                    ati.TileGroup = velvatix.Helper.StrUtilities.Nz(ati.TileGroup, tgText)
                    ' Comparing an enum with Nothing tests for its default zero value, so only a
                    ' tile whose size is still that default takes the group's size.
                    If ati.TileSize = Nothing Then ati.TileSize = tgSize
                    list.Add(ati)
                Next
            Next
            Return list
        End Function

        ''' <summary>
        ''' Shows or hides each tile in the container and sets its image, based on the module list
        ''' and the current user's permissions. Items whose Tag is not a TileInfo are left
        ''' untouched.
        ''' </summary>
        Public Shared Sub ApplySecurity(container As DevExpress.XtraBars.Docking2010.Views.WindowsUI.TileContainer)
            ' BeginUpdate and EndUpdate bracket the loop so that the visibility and image changes
            ' reach the container as one batch rather than item by item.
            container.BeginUpdate()
            Dim info = velvatix.Helper.PhoebusSerialInfo.FetchSerialInfo
            ' The module list is fetched once before the loop, so every tile is checked against
            ' the same list.
            Dim _M As List(Of String) = info.SerializedModules
            For Each item In container.Items
                Dim ati = TryCast(item.Tag, TileInfo)
                If ati IsNot Nothing Then
                    ' Only Module tiles are filtered by the module list. Source is compared
                    ' case-sensitively, and SYS tiles go straight to the permission test. A module
                    ' tile found in the list is made visible here but can still be hidden by the
                    ' permission check below.
                    If ati.Source.Equals("Module") Then
                        ' List.Contains uses exact string equality, so case matters: an entry "la"
                        ' would not enable the LA tile.
                        If _M.Contains(ati.Code) Then
                            item.Visible = True
                        Else
                            item.Visible = False
                            Continue For
                        End If
                    End If

                    ' A failed permission check hides the tile and skips the image step.
                    ' Non-module tiles are never set visible in this method, so a non-module tile
                    ' that was already hidden stays hidden.
                    If Not velvatix.UsrMan.Permission.isPermited(ati.SecurityKey) Then
                        item.Visible = False
                        Continue For
                    End If

                    ' Only the first element of the tile receives the TileInfo image, and only
                    ' when the tile has passed both checks.
                    If item.Elements.Count > 0 Then item.Elements(0).Image = ati.Image
                End If
            Next
            container.EndUpdate()
        End Sub

        ''' <summary>
        ''' Appends to original every tile from merge whose Id is not already represented, and
        ''' returns True when at least one tile was added. The original list is changed in place.
        ''' </summary>
        Public Shared Function Merge2TileInfoList(original As List(Of TileInfo), merge As IEnumerable(Of TileInfo)) As Boolean
            ' If either list is missing, the method returns False and changes nothing.
            If original Is Nothing OrElse merge Is Nothing Then Return False
            Dim tileInx As New Dictionary(Of String, TileInfo)
            Dim result = False

            For Each ati In original
                Dim k = ati.Id
                ' A tile tagged with a system ADATInfo is indexed by its DataType instead of its
                ' Id. For example, an original tile with Id X1 and DataType Forms is keyed Forms,
                ' so a merge tile with Id Forms is skipped while a merge tile with Id X1 is
                ' appended.
                If ati.Tag IsNot Nothing AndAlso TypeOf ati.Tag Is velvatix.BO.Apps.ADATInfo Then
                    Dim adat = DirectCast(ati.Tag, velvatix.BO.Apps.ADATInfo)
                    If adat.IsSystemTile Then
                        k = adat.DataType
                    End If
                End If
                ' When two tiles in original share a key, the first one wins and the later ones
                ' are not indexed.
                If Not tileInx.ContainsKey(k) Then
                    tileInx.Add(k, ati)
                End If
            Next

            ' The index is not updated inside this loop, so two merge tiles that share an Id not
            ' found in original are both appended.
            For Each ati In merge
                If Not tileInx.ContainsKey(ati.Id) Then
                    original.Add(ati)
                    result = True
                End If
            Next
            Return result
        End Function

    End Class
End Namespace
