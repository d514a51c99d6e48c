' Describes one launcher tile (identity, group, command, colours, texts, size, image, optional
' frames and a stored XML layout) and applies it to a DevExpress WindowsUI Tile. Shared
' NewTileInfo overloads fill an instance from an APPSInfo, an ADATInfo record, an XML element or a
' mapped DataRow, and CreateTileInfos turns table rows that share a Code into one tile with
' several frames. UpdateElements draws a tile by restoring TileLayout and falls back to Update
' when that layout cannot be parsed or restored. MyArgs parses Command into velvatixCmdArgs, and
' TileInfoToXML writes part of the state back out. GetApplication_TileInfos lists the current
' user's pinned ADAT tiles that pass the access-group check and merges the built-in apps into
' them.
Imports System.Drawing
Imports System.Text.RegularExpressions
Imports velvatix.BO.Apps
Imports velvatix.Helper
Imports velvatix.Helper.Context
Imports DevExpress.XtraBars.Docking2010.Views.WindowsUI
Imports DevExpress.XtraEditors
Imports velvatix.UI.Extensions
Imports System.Xml.Linq
Imports velvatix.BO
Imports velvatix.BO.Gadget
Imports System.Windows.Forms
Imports System.Data
Imports velvatix.BO.Apps.ADATInfoList
Imports velvatix.UsrMan


Namespace Apps

    <Serializable()> _
    Public Class TileInfo

        ''' <summary>
        ''' Joins Source and Code with a colon, so Source "X" and Code "42" give "X:42". ToString
        ''' returns it, Equals compares against it, and Update uses it as the tile name.
        ''' </summary>
        ReadOnly Property Id As String
            Get
                Return String.Format("{0}:{1}", _Source, _Code)
            End Get
        End Property


        Property Code As String = String.Empty
        Property TileGroup As String = String.Empty
        Property [Base] As String = String.Empty
        Property Command As String = String.Empty
        Property SecurityKey As String = String.Empty
        Property DataAccessGroup As String = String.Empty

        Property BackColor As Color
        Property ForeColor As Color
        Property Source As String = String.Empty

        ''' <summary>
        ''' Image key passed to ResourceProxy.GetImg on first read of Image. The factories set it to
        ''' AppCode, to "PIN_" plus LineNo, to the XML Image attribute (or Code when that is
        ''' missing), or to the ImageId column.
        ''' </summary>
        Public _imageId As String = String.Empty
        Dim _image As Image = Nothing
        ''' <summary>
        ''' Loads lazily and caches the result; a Nothing result is not cached, so the lookup runs
        ''' again on the next read.
        ''' </summary>
        Property Image As Image
            Get
                If _image Is Nothing Then
                    _image = BO.ResourceProxy.GetImg(_imageId, Nothing)
                End If
                Return _image
            End Get
            Set(value As Image)
                _image = value
            End Set
        End Property

        Property TileSize As TileItemSize = TileItemSize.Medium

        Property Text As String
        Property TextA1 As String
        Property TextB1 As String
        Property TextA2 As String
        Property TextB2 As String

        Dim _frames As New List(Of TileFrameInfo)
        ''' <summary>
        ''' With more than one frame, Update builds animated frames instead of one set of elements;
        ''' CreateTileInfos appends a frame here for every row that shares a Code.
        ''' </summary>
        Property MyFrames As List(Of TileFrameInfo)
            Get
                Return _frames
            End Get
            Set(value As List(Of TileFrameInfo))
                _frames = value
            End Set
        End Property

#Region " Layout "
        ''' <summary>
        ''' XML string that UpdateElements parses; when it is empty or invalid, parsing throws and
        ''' drawing falls back to Update.
        ''' </summary>
        Property TileLayout As String = String.Empty
#End Region 'Layout 

#Region " Methods "
        ''' <summary>
        ''' Returns TextB1 when it has text, otherwise the resource string whose key is Code.
        ''' </summary>
        Function GetText() As String
            If Not String.IsNullOrEmpty(TextB1) Then
                Return TextB1
            End If
            Return SatResourceProxy.ResStr(Code)
        End Function

        Property Tag As Object

        Function MyArgs() As velvatixCmdArgs

            Dim _shortCut As String = Command, ID As String = String.Empty
            Dim _dic As New Dictionary(Of String, String)

            If Command.Contains("//") Then
                ' The lookbehind starts the match just after "//" and stops before "?", so any
                ' scheme prefix is dropped.
                _shortCut = Regex.Match(Command, "(?<=\/\/)[^?]+").Value
            Else
                _shortCut = Regex.Match(Command, "[^?]+").Value
            End If

            If Command.Contains("?") Then
                ' "[^?]+$" matches only the text after the last "?", which SplitToParaDic turns
                ' into key/value pairs.
                _dic = Regex.Match(Command, "[^?]+$").Value.SplitToParaDic(True)
            End If

            Return New velvatixCmdArgs() With {._shortCut = _shortCut, .ID = _dic.Values(0), ._RelatedData = _dic, .IsUCPart = Me.Base.Equals("UCBase", StringComparison.OrdinalIgnoreCase)}
        End Function


        ''' <summary>
        ''' One shared generator keeps successive tiles from drawing the same random values when
        ''' many Random instances are created close together.
        ''' </summary>
        Private Shared ReadOnly _sharedRnd As New Random()

        <Obsolete()> _
        Sub Update(pTile As Tile)
            pTile.Name = Id
            pTile.Group = TileGroup
            pTile.Tag = Me

            pTile.Properties.ItemSize = TileSize
            pTile.Properties.AllowHtmlDraw = False
            pTile.Frames.Clear()
            pTile.Elements.Clear()
            ' A single frame or none is treated like a plain tile built from this object's own
            ' texts and image.
            If MyFrames.Count > 1 Then
                For Each fra In MyFrames
                    Dim itm2 As New TileItemFrame()
                    itm2.Elements.Add(New TileItemElement() With {.Image = fra.Image, .ImageAlignment = GetTileItemContentAlignment(TileSize)})
                    ' Three of the corner texts go through ResStr as resource keys, but TextA2 is
                    ' shown as is, both here and in the plain-tile branch.
                    itm2.Elements.Add(CreateTileItemElement(SatResourceProxy.ResStr(fra.TextB1), TileItemContentAlignment.BottomLeft, Point.Empty, 10))
                    itm2.Elements.Add(CreateTileItemElement(SatResourceProxy.ResStr(fra.TextB2), TileItemContentAlignment.BottomRight, Point.Empty, 9))
                    itm2.Elements.Add(CreateTileItemElement(SatResourceProxy.ResStr(fra.TextA1), TileItemContentAlignment.TopLeft, Point.Empty, 9))
                    itm2.Elements.Add(CreateTileItemElement(fra.TextA2, TileItemContentAlignment.TopRight, Point.Empty, 9))
                    ' Random.Next excludes its upper bound, so each frame changes after 1000 to
                    ' 6999 ms, which staggers tiles so they do not all animate together.
                    itm2.Interval = _sharedRnd.Next(1000, 7000)
                    itm2.AnimateText = True
                    itm2.AnimateBackgroundImage = True
                    itm2.AnimateImage = True
                    ' Picks a value from 0 to 6 and casts it to the animation type enum.
                    itm2.Animation = CType(_sharedRnd.Next(7), DevExpress.XtraEditors.TileItemContentAnimationType)

                    pTile.Frames.Add(itm2)
                Next
            Else
                pTile.Elements.Add(New TileItemElement() With {.Image = Image, .ImageAlignment = GetTileItemContentAlignment(TileSize)})
                ' A wide tile that has an image shows only the image; the four corner texts are
                ' added only in every other case.
                If Not (Image IsNot Nothing AndAlso TileSize = TileItemSize.Wide) Then
                    pTile.Elements.Add(CreateTileItemElement(SatResourceProxy.ResStr(TextB1), TileItemContentAlignment.BottomLeft, Point.Empty, 10))
                    pTile.Elements.Add(CreateTileItemElement(SatResourceProxy.ResStr(TextB2), TileItemContentAlignment.BottomRight, Point.Empty, 9))
                    pTile.Elements.Add(CreateTileItemElement(SatResourceProxy.ResStr(TextA1), TileItemContentAlignment.TopLeft, Point.Empty, 9))
                    pTile.Elements.Add(CreateTileItemElement(TextA2, TileItemContentAlignment.TopRight, Point.Empty, 9))
                End If
            End If

            ' Hovered and Selected copy the Normal back colour, and every state's border uses
            ' BackColor, so the tile's look does not change on hover or selection.
            pTile.Appearances.Normal.ForeColor = ForeColor
            pTile.Appearances.Normal.BackColor = BackColor
            pTile.Appearances.Hovered.BackColor = pTile.Appearances.Normal.BackColor
            pTile.Appearances.Selected.BackColor = pTile.Appearances.Hovered.BackColor
            pTile.Appearances.Normal.BorderColor = BackColor
            pTile.Appearances.Hovered.BorderColor = pTile.Appearances.Normal.BorderColor
            pTile.Appearances.Selected.BorderColor = pTile.Appearances.Hovered.BorderColor
        End Sub

        ''' <summary>
        ''' Prefers the stored XML layout. Any exception from parsing or restoring goes to Update,
        ''' and an exception there is logged and not rethrown, so a caller never sees a drawing
        ''' failure.
        ''' </summary>
        Sub UpdateElements(pTile As Tile)
            Try
                Dim xmlTile As XElement = XElement.Parse(TileLayout)
                Extensions.RestoreTileFromXML(pTile, xmlTile, Nothing)
            Catch ex As Exception
                Try
                    Update(pTile)
                Catch ex2 As Exception
                    TextLogger.Log(ex2)
                End Try
            End Try
        End Sub

        Public Overrides Function ToString() As String
            Return Id
        End Function

        Public Overrides Function Equals(obj As Object) As Boolean
            ' Compares Id with obj.ToString(), so another TileInfo with the same Source and Code,
            ' or the plain string "Source:Code", counts as equal.
            Return Id.Equals(obj.ToString)
        End Function

        Function IsSystemTile() As Boolean
            ' True when Source matches any of the alternatives SYS, Module or Settings.
            Return Source.MatchesRegExp("SYS|Module|Settings", True)
        End Function

#End Region 'Methods

#Region " Shared Functions "

        ''' <summary>
        ''' Source is the schema name of the APPSInfo type, so Id becomes that name plus ":" plus
        ''' the app code. TileSize is parsed from the enum name, ignoring case, and Text copies the
        ''' title. FromHtml accepts HTML colour strings such as "#RRGGBB" or named colours.
        ''' </summary>
        Public Shared Function NewTileInfo(pAppInfo As APPSInfo) As TileInfo
            Dim tile As New TileInfo() With {.TileGroup = pAppInfo.Category, _
                                      .Code = pAppInfo.Code, _
                                      .Command = CType(pAppInfo.Command, String), _
                                      ._imageId = pAppInfo.AppCode, _
                                      .SecurityKey = String.Empty, _
                                      .BackColor = ColorTranslator.FromHtml(pAppInfo.BackColor), _
                                      .ForeColor = ColorTranslator.FromHtml(pAppInfo.ForeColor), _
                                      .TileSize = CType([Enum].Parse(GetType(TileItemSize), pAppInfo.TileSize, True), TileItemSize), _
                                      .TextB1 = pAppInfo.Title, _
                                      .TextB2 = pAppInfo.CurrentVersion, _
                                      .Tag = pAppInfo}
            With tile
                .Text = .TextB1
                .Source = GetType(APPSInfo).ToClassSchemaName()
            End With
            Return tile
        End Function

        ''' <summary>
        ''' Most values are read by field name from the record. BackColor is first set from
        ''' "BackColor" and then overwritten in the With block from "BackgroundColor", so the latter
        ''' wins. TileSize defaults to 2 when the field is empty and is cast as an integer. LineNo 7
        ''' gives image key "PIN_7".
        ''' </summary>
        Public Shared Function NewTileInfo(pADATInfo As ADATInfo) As TileInfo
            Dim tile As New TileInfo() With {.TileGroup = pADATInfo.GetDataByName("TileGroup"), _
                                      .Code = pADATInfo.Code, _
                                      .Command = pADATInfo.GetArgs().ToUrlCommandString(False), _
                                      .DataAccessGroup = pADATInfo.DataAccessGroup(), _
                                      .TextA1 = pADATInfo.GetDataByName("TextA1"), _
                                      .ForeColor = ColorTranslator.FromHtml(pADATInfo.GetDataByName("ForeColor")), _
                                      .BackColor = ColorTranslator.FromHtml(pADATInfo.GetDataByName("BackColor")), _
                                      .TextB1 = pADATInfo.GetDataByName("TextB1"), _
                                      .TextB2 = pADATInfo.GetDataByName("TextB2"), _
                                      .TextA2 = pADATInfo.GetDataByName("TextA2"), _
                                      .TileLayout = pADATInfo.GetDataByName("TileLayout"), _
                                      .Tag = pADATInfo}
            With tile
                .Source = GetType(ADATInfo).ToClassSchemaName()
                ._imageId = String.Format("PIN_{0}", pADATInfo.LineNo)
                .TileSize = CType(StrUtilities.Nz(pADATInfo.GetDataByName("TileSize"), 2).ToInteger(), TileItemSize)
                .BackColor = ColorTranslator.FromHtml(pADATInfo.GetDataByName("BackgroundColor"))
                .Text = .TextB1
            End With
            Return tile
        End Function

        Public Shared Function NewTileInfo(pTileXml As XElement) As TileInfo

            ' Returns Nothing for a missing element rather than an empty tile.
            If pTileXml Is Nothing Then Return Nothing

            Dim tile As New TileInfo()
            With tile

                .Source = DNz(pTileXml.@Source, String.Empty)
                .Code = DNz(pTileXml.@Code, String.Empty)
                .Base = DNz(pTileXml.@Base, String.Empty)
                .TileGroup = DNz(pTileXml.@TileGroup, String.Empty)
                .BackColor = ColorTranslator.FromHtml(DNz(pTileXml.@BackColor, String.Empty))
                .ForeColor = ColorTranslator.FromHtml(DNz(pTileXml.@ForeColor, String.Empty))
                .Text = DNz(pTileXml.@Text, String.Empty)
                .Command = DNz(pTileXml.<Command>.Value, String.Empty)

                ' The SecurityKey attribute wins; the child element is used only when the
                ' attribute is absent.
                .SecurityKey = DNz(If(pTileXml.@SecurityKey, pTileXml.<SecurityKey>.Value), String.Empty)
                .DataAccessGroup = DNz(pTileXml.@DataAccessGroup, String.Empty)

                ._imageId = DNz(pTileXml.@Image, .Code)
                .TextA1 = DNz(pTileXml.@TextA1, String.Empty)
                .TextA2 = DNz(pTileXml.@TextA2, String.Empty)
                .TextB1 = DNz(pTileXml.@TextB1, String.Empty)
                .TextB2 = DNz(pTileXml.@TextB2, String.Empty)
                .TileLayout = DNz(pTileXml.@TileLayout, String.Empty)

                ' A missing or empty TileSize gives Default; any other value must be an enum name,
                ' ignoring case, or Enum.Parse throws.
                If DNz(pTileXml.@TileSize, String.Empty) = String.Empty Then
                    .TileSize = TileItemSize.Default
                Else
                    .TileSize = CType([Enum].Parse(GetType(TileItemSize), pTileXml.@TileSize, True), TileItemSize)
                End If
                ' Frames come from every descendant "frame" element, not only direct children.
                ._frames = BuildFrames(pTileXml)
            End With
            Return tile
        End Function

        ''' <summary>
        ''' Reads only the columns present in cols, so unmapped properties keep their defaults.
        ''' TileSize falls back to Medium when the column is absent or empty. Tag receives a
        ''' dictionary built from the row.
        ''' </summary>
        Private Shared Function NewTileInfo(row As DataRow, cols As Dictionary(Of String, Integer)) As TileInfo
            Dim tile As New TileInfo()
            With tile
                If cols.ContainsKey("Code") Then .Code = DNz(row(cols("Code")), String.Empty)
                If cols.ContainsKey("TileGroup") Then .TileGroup = DNz(row(cols("TileGroup")), String.Empty)
                If cols.ContainsKey("Command") Then .Command = DNz(row(cols("Command")), String.Empty)
                If cols.ContainsKey("SecurityKey") Then .SecurityKey = DNz(row(cols("SecurityKey")), String.Empty)
                If cols.ContainsKey("DataAccessGroup") Then .DataAccessGroup = DNz(row(cols("DataAccessGroup")), String.Empty)

                If cols.ContainsKey("BackColor") Then .BackColor = ColorTranslator.FromHtml(DNz(row(cols("BackColor")), String.Empty))
                If cols.ContainsKey("ForeColor") Then .ForeColor = ColorTranslator.FromHtml(DNz(row(cols("ForeColor")), String.Empty))
                If cols.ContainsKey("Text") Then .Text = DNz(row(cols("Text")), String.Empty)

                If cols.ContainsKey("ImageId") Then ._imageId = DNz(row(cols("ImageId")), String.Empty)
                If cols.ContainsKey("TextA1") Then .TextA1 = DNz(row(cols("TextA1")), String.Empty)
                If cols.ContainsKey("TextA2") Then .TextA2 = DNz(row(cols("TextA2")), String.Empty)
                If cols.ContainsKey("TextB1") Then .TextB1 = DNz(row(cols("TextB1")), String.Empty)
                If cols.ContainsKey("TextB2") Then .TextB2 = DNz(row(cols("TextB2")), String.Empty)

                If cols.ContainsKey("TileSize") Then
                    If DNz(row(cols("TileSize")), String.Empty) = String.Empty Then
                        .TileSize = TileItemSize.Medium
                    Else
                        .TileSize = CType([Enum].Parse(GetType(TileItemSize), CStr(row(cols("TileSize"))), True), TileItemSize)
                    End If
                Else
                    .TileSize = TileItemSize.Medium
                End If

                .Tag = row.DataRow2Dic(Nothing)
            End With
            Return tile
        End Function

        ''' <summary>
        ''' Resolves each frame text through ResStr while building. Every frame takes its TileSize
        ''' from the parent tile's attribute, not from the frame element.
        ''' </summary>
        Private Shared Function BuildFrames(pTileXml As XElement) As List(Of TileFrameInfo)
            Dim _frames As New List(Of TileFrameInfo)
            For Each frame As XElement In pTileXml.Descendants("frame")
                Dim fra As New TileFrameInfo()
                With fra
                    .Text = SatResourceProxy.ResStr(DNz(frame.@Text, String.Empty))
                    .TextA1 = SatResourceProxy.ResStr(DNz(frame.@TextA1, String.Empty))
                    .TextB1 = SatResourceProxy.ResStr(DNz(frame.@TextB1, String.Empty))
                    .TextA2 = SatResourceProxy.ResStr(DNz(frame.@TextA2, String.Empty))
                    .TextB2 = SatResourceProxy.ResStr(DNz(frame.@TextB2, String.Empty))
                    .TextAlignment = DNz(frame.@TextAlignment, String.Empty)
                    ._imageId = DNz(frame.@Image, String.Empty)

                    If DNz(pTileXml.@TileSize, String.Empty) = String.Empty Then
                        .TileSize = TileItemSize.Default
                    Else
                        .TileSize = CType([Enum].Parse(GetType(TileItemSize), DNz(pTileXml.@TileSize, String.Empty), True), TileItemSize)
                    End If
                End With
                _frames.Add(fra)
            Next
            Return _frames
        End Function

        ''' <summary>
        ''' Deletes only ADAT and DBL backed tiles; any other Source does nothing. For ADAT the Code
        ''' must convert to an integer.
        ''' </summary>
        Sub Delete()
            Select Case Source
                Case GetType(ADATInfo).ToClassSchemaName()
                    ADAT.DeleteADAT(CInt(Code))
                Case GetType(DBLInfo).ToClassSchemaName()
                    DBL.DeleteDBL(Code)
            End Select
        End Sub

        Private Shared Function GetPinnedPart_TileInfos() As List(Of TileInfo)
            Dim _ts As New List(Of TileInfo)

            Dim ig As String

            'Pinned Parts
            ig = String.Format("{0}_{1}", velvatixContext.CurrentBECode(), velvatixContext.CurrentUserCode())
            ' Keeps ADAT records whose DataType starts with "PIN_" and whose VersionNo is empty
            ' (shared by everyone) or equals the current business entity and user key.
            Dim pinnedParts = (From Info In ADATInfoList.GetADATInfoList() Where Info.DataType.StartsWith("PIN_") AndAlso (Info.VersionNo = String.Empty OrElse Info.VersionNo = ig)).ToList()

            For Each itm In pinnedParts
                Dim _ti As TileInfo = NewTileInfo(itm)
                ' Leaves out tiles whose DataAccessGroup the current user cannot access.
                If DAG.CanAccess(_ti.DataAccessGroup) Then
                    _ts.Add(_ti)
                End If
            Next

            Return _ts

        End Function

        Public Shared Function GetApplication_TileInfos() As List(Of TileInfo)
            ' Starts from the pinned tiles and then lets APPS_Model merge the built-in app tiles
            ' into the same list.
            Dim apps As List(Of TileInfo) = GetPinnedPart_TileInfos()
            APPS_Model.Merge2TileInfoList(apps, APPS_Model.GetBuiltInApps_TileInfos())
            Return apps
        End Function

        ''' <summary>
        ''' Uses the given column map, or the table's own columns when none is given. With a Code
        ''' column, rows are grouped by Code. A single row becomes one tile. Several rows become one
        ''' tile built from the first row, with one frame per row, the first row included. Three
        ''' rows with Code "A" give one tile with three frames, which Update then shows as animated
        ''' frames. Without a Code column, each row becomes its own tile.
        ''' </summary>
        Public Shared Function CreateTileInfos(dt As DataTable, Optional mappedCols As Dictionary(Of String, Integer) = Nothing) As List(Of TileInfo)
            Dim rs As New List(Of TileInfo)
            Dim cols As Dictionary(Of String, Integer) = If(mappedCols Is Nothing, dt.MyColumns(), mappedCols)
            If cols.ContainsKey("Code") Then
                Dim codeCol As Integer = cols("Code")
                Dim rows = (From row As DataRow In dt.Rows Select Code = row(codeCol), row).ToList

                Dim ItmsGroup = From itm In rows Group By Code = itm.Code Into Group

                For Each Grp In ItmsGroup
                    If Grp.Group.Count = 1 Then
                        rs.Add(NewTileInfo(Grp.Group(0).row, cols))
                    ElseIf Grp.Group.Count > 1 Then
                        Dim tile As TileInfo = NewTileInfo(Grp.Group(0).row, cols)
                        rs.Add(tile)
                        For Each item As Object In Grp.Group
                            Dim frame = TileFrameInfo.NewTileFrameInfo(item.row, cols)
                            tile.MyFrames.Add(frame)
                        Next
                    End If
                Next
            Else
                For Each row In dt.Rows
                    rs.Add(NewTileInfo(row, cols))
                Next

            End If
            Return rs
        End Function

        Function TileInfoToXML() As XElement

            ' Writes only Source, Base, Code, Image, DataAccessGroup, SecurityKey and Command.
            ' Reading this back with NewTileInfo(XElement) leaves colours, texts and layout empty
            ' and TileSize at Default.
            Dim tileXml As XElement = <tile Source=<%= Source %> Base=<%= Base %> Code=<%= Code %> Image=<%= _imageId %> DataAccessGroup=<%= DataAccessGroup %> SecurityKey=<%= SecurityKey %>>
                                          <Command><%= Command %></Command>
                                      </tile>
            Return tileXml

        End Function

        ''' <summary>
        ''' Builds a minimal TileItem layout with ItemSize "2" and two elements: the shortcut text
        ''' with TextAlignment 10, and the full URL command.
        ''' </summary>
        Shared Function DefaultTileXML(Arg As velvatixCmdArgs) As XElement
            Dim tileXml As New XElement("TileItem")

            tileXml.Add(New XElement("ItemSize", "2"))

            Dim elm As XElement = <Elements>
                                      <TileItemElement>
                                          <Text><%= Arg.ShortCut %></Text>
                                          <TextAlignment>10</TextAlignment>
                                      </TileItemElement>

                                      <TileItemElement>
                                          <Text><%= Arg.UrlCommand %></Text>
                                      </TileItemElement>
                                  </Elements>

            tileXml.Add(elm)

            Return tileXml
        End Function

#End Region 'Shared Functions

    End Class


End Namespace
