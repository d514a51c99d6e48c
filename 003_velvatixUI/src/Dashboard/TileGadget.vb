' Shows rows from a data table as tiles in a DevExpress TileControl, and runs configured commands
' when a tile is clicked or double-clicked. Public fields name the data columns that feed each
' tile field, and a saved tile layout is kept alongside them. Both the field values and the
' control's display settings are written into the base settings XML and read back from it.
' LoadGadget and RefreshGadget both call LoadDataToTile and then DecorateGadget. The _isLoading
' flag makes the click handlers ignore events while tiles are being rebuilt.
Imports DevExpress.Utils
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraEditors
Imports velvatix.UI.Apps
Imports velvatix.UI.Extensions
Imports velvatix.Helper
Imports velvatix.BO

Namespace Dashboard
Public Class TileGadget

#Region " Designer generated code "
    ''' <summary>
    ''' These hold column names in the data table, not tile values. LoadDataToTile looks each name
    ''' up among the table's headers to decide which column feeds each tile field.
    ''' </summary>
    Public _id As String = String.Empty
    Public _code As String = String.Empty
    Public _tileGroup As String = String.Empty
    Public _command As String = String.Empty
    Public _securityKey As String = String.Empty
    Public _dataAccessGroup As String = String.Empty
    Public _backColor As String = String.Empty
    Public _foreColor As String = String.Empty
    Public _text As String = String.Empty
    Public _imageId As String = String.Empty
    Public _textA1 As String = String.Empty
    Public _textA2 As String = String.Empty
    Public _textB1 As String = String.Empty
    Public _textB2 As String = String.Empty
    Public _tileSize As String = String.Empty

    ''' <summary>
    ''' Holds the uncompressed layout string. It is compressed only inside the XML, and an empty
    ''' value means no saved layout is applied.
    ''' </summary>
    Dim _tileLayout As String = String.Empty

    ''' <summary>
    ''' Set only around the tile rebuild in LoadDataToTile, so that the click handlers exit early
    ''' while tiles are being replaced.
    ''' </summary>
    Dim _isLoading As Boolean = False
    Public Sub New(id As String)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        If String.IsNullOrWhiteSpace(id) Then
            ' A blank id marks a new gadget, and its id comes from the hash of a fresh Guid. That
            ' hash is an Integer that may be negative, so the Name can read like "G-1234".
            _GadgetID = Guid.NewGuid().GetHashCode()
            _IsNew = True
        Else
            _GadgetID = id
            _IsNew = False
        End If

        ' The control name is "G" followed by the id, so id "42" gives "G42".
        Me.Name = String.Format("G{0}", _GadgetID)
    End Sub
#End Region

#Region "Gadget specific implementation"

#Region "Save and restore"
    ''' <summary>
    ''' SetElementValue replaces a child of the same name, so saving repeatedly never duplicates
    ''' elements. Enum properties are stored with CInt so that RestoreSettingFromXML can assign the
    ''' integers back.
    ''' </summary>
    Protected Overrides Function SaveSettingsToXML() As System.Xml.Linq.XElement
        Dim root As XElement = MyBase.SaveSettingsToXML()
        root.SetElementValue("_id", _id)
        root.SetElementValue("_code", _code)
        root.SetElementValue("_tileGroup", _tileGroup)
        root.SetElementValue("_command", _command)
        root.SetElementValue("_securityKey", _securityKey)
        root.SetElementValue("_dataAccessGroup", _dataAccessGroup)

        root.SetElementValue("_backColor", _backColor)
        root.SetElementValue("_foreColor", _foreColor)
        root.SetElementValue("_text", _text)
        root.SetElementValue("_imageId", _imageId)
        root.SetElementValue("_textA1", _textA1)
        root.SetElementValue("_textA2", _textA2)
        root.SetElementValue("_textB1", _textB1)
        root.SetElementValue("_textB2", _textB2)
        root.SetElementValue("_tileSize", _tileSize)

        root.SetElementValue("Orientation", CInt(TileControl1.Orientation))
        root.SetElementValue("ScrollMode", CInt(TileControl1.ScrollMode))
        root.SetElementValue("HorizontalContentAlignment", CInt(TileControl1.HorizontalContentAlignment))
        root.SetElementValue("VerticalContentAlignment", CInt(TileControl1.VerticalContentAlignment))
        root.SetElementValue("ShowGroupText", TileControl1.ShowGroupText)
        root.SetElementValue("ShowText", TileControl1.ShowText)
        root.SetElementValue("ItemSize", TileControl1.ItemSize)
        root.SetElementValue("RowCount", TileControl1.RowCount)
        root.SetElementValue("ColumnCount", TileControl1.ColumnCount)
        root.SetElementValue("ItemTextShowMode", CInt(TileControl1.ItemTextShowMode))
        root.SetElementValue("IndentBetweenGroups", TileControl1.IndentBetweenGroups)
        root.SetElementValue("IndentBetweenItems", TileControl1.IndentBetweenItems)
        Try
            ' Any exception while encoding the background image is swallowed, so the save still
            ' succeeds but without a BackgroundImage element.
            Dim back64 As String = TileControl1.BackgroundImage.ToBase64String(System.Drawing.Imaging.ImageFormat.Png)
            root.SetElementValue("BackgroundImage", back64)
        Catch ex As Exception
        End Try
        ' Only when _isReset is false is the current layout captured into _tileLayout and written
        ' compressed. Otherwise no layout element is added here.
        If Not _isReset Then
            _tileLayout = TileControl1.SaveLayoutToString
            root.SetElementValue("_tileLayout", Compressor.Compress(_tileLayout))
        End If

        Return root
    End Function

    ''' <summary>
    ''' The base call fills _settings before these reads. A missing element gives Nothing from
    ''' Value, which is passed to Nz along with the default shown beside it.
    ''' </summary>
    Protected Overrides Sub RestoreSettingFromXML(xmlStr As String)
        MyBase.RestoreSettingFromXML(xmlStr)
        _id = Nz(_settings.Descendants("_id").Value, String.Empty)
        _code = Nz(_settings.Descendants("_code").Value, String.Empty)
        _tileGroup = Nz(_settings.Descendants("_tileGroup").Value, String.Empty)
        _command = Nz(_settings.Descendants("_command").Value, String.Empty)
        _securityKey = Nz(_settings.Descendants("_securityKey").Value, String.Empty)
        _dataAccessGroup = Nz(_settings.Descendants("_dataAccessGroup").Value, String.Empty)

        _backColor = Nz(_settings.Descendants("_backColor").Value, String.Empty)
        _foreColor = Nz(_settings.Descendants("_foreColor").Value, String.Empty)
        _text = Nz(_settings.Descendants("_text").Value, String.Empty)
        _imageId = Nz(_settings.Descendants("_imageId").Value, String.Empty)
        _textA1 = Nz(_settings.Descendants("_textA1").Value, String.Empty)
        _textA2 = Nz(_settings.Descendants("_textA2").Value, String.Empty)
        _textB1 = Nz(_settings.Descendants("_textB1").Value, String.Empty)
        _textB2 = Nz(_settings.Descendants("_textB2").Value, String.Empty)
        _tileSize = Nz(_settings.Descendants("_tileSize").Value, String.Empty)

        ' The stored text is converted to each property's type on assignment. Missing values give
        ' item size 120 and zero for counts and indents.
        TileControl1.ShowGroupText = Nz(_settings.Descendants("ShowGroupText").Value, False)
        TileControl1.ShowText = Nz(_settings.Descendants("ShowText").Value, False)
        TileControl1.ItemSize = Nz(_settings.Descendants("ItemSize").Value, 120)
        TileControl1.RowCount = Nz(_settings.Descendants("RowCount").Value, 0)
        TileControl1.ColumnCount = Nz(_settings.Descendants("ColumnCount").Value, 0)
        TileControl1.ItemTextShowMode = Nz(_settings.Descendants("ItemTextShowMode").Value, 0)
        TileControl1.IndentBetweenItems = Nz(_settings.Descendants("IndentBetweenItems").Value, 0)
        TileControl1.IndentBetweenGroups = Nz(_settings.Descendants("IndentBetweenGroups").Value, 0)

        ' These enum properties are set from the integers written by CInt in SaveSettingsToXML.
        TileControl1.Orientation = Nz(_settings.Descendants("Orientation").Value, 0)
        TileControl1.ScrollMode = Nz(_settings.Descendants("ScrollMode").Value, 0)
        TileControl1.HorizontalContentAlignment = Nz(_settings.Descendants("HorizontalContentAlignment").Value, 0)
        TileControl1.VerticalContentAlignment = Nz(_settings.Descendants("VerticalContentAlignment").Value, 0)

        TileControl1.BackgroundImage = Nz(_settings.Descendants("BackgroundImage").Value, String.Empty).ToImg
        ' The decompressed layout is only kept in _tileLayout here. LoadDataToTile applies it to
        ' the control after the tiles have been rebuilt.
        Dim layoutStr As String = Nz(_settings.Descendants("_tileLayout").Value, String.Empty)
        layoutStr = Compressor.Decompress(layoutStr)
        _tileLayout = layoutStr

    End Sub
    ''' <summary>
    ''' Uses the same defaults as restore (item size 120, zero rows and columns). Clearing
    ''' _tileLayout lets the next load keep the arrangement that PopulateTiles produces.
    ''' </summary>
    Public Overrides Sub ResetLayout()
        _tileLayout = String.Empty
        TileControl1.ItemSize = 120
        TileControl1.ColumnCount = 0
        TileControl1.RowCount = 0
        TileControl1.BackgroundImage = Nothing
        TileControl1.Refresh()
    End Sub
#End Region


    ''' <summary>
    ''' Settings are read only if none are loaded yet. Errors are logged and reported, and the
    ''' cursor is reset after the Try block, so it returns to the arrow on failure too.
    ''' </summary>
    Public Overrides Sub LoadGadget()
        Try
            Me.Cursor = Cursors.WaitCursor
            If _settings Is Nothing Then
                ReadGadgetSettingFromRFMSC(Me.GadgetID)
            End If

            'note: set GadgetRootPanel border before LoadData to load layout
            GadgetRootPanel.BorderStyle = _borderStyle
            LoadDataToTile()

            DecorateGadget()

        Catch ex As Exception
            TextLogger.Log(ex)
            SendMsg(ex)
        End Try

        Me.Cursor = Cursors.Arrow
    End Sub

    ''' <summary>
    ''' Follows the same sequence as LoadGadget, but calls the base refresh instead of reading the
    ''' settings.
    ''' </summary>
    Public Overrides Sub RefreshGadget()
        Try
            Me.Cursor = Cursors.WaitCursor
            MyBase.RefreshGadget()
 
            LoadDataToTile()

            DecorateGadget()

        Catch ex As Exception
            TextLogger.Log(ex)
            SendMsg(ex)
        End Try

        Me.Cursor = Cursors.Arrow
    End Sub

    Private Sub LoadDataToTile()
        TileControl1.Groups.Clear()

        Dim dt As DataTable = Nothing
        ' The query definition is the source only when there is no template and _qdID is set. For
        ' example, _template "" with _qdID "Q1" calls ReadQDData, while any non-blank template
        ' uses ReadData over DataRange.
        If String.IsNullOrWhiteSpace(_template) AndAlso Not String.IsNullOrEmpty(_qdID) Then
            dt = ReadQDData()
        Else
            dt = ReadData(Me.DataRange, True)
        End If

        ' A Nothing table leaves the group list empty and does not touch _isLoading.
        If dt IsNot Nothing Then
            _isLoading = True

            ' headers maps each column name to its index. Each configured name that is found is
            ' stored under the fixed key that CreateTileInfos reads, and a name that is not found
            ' leaves its key absent.
            Dim headers As Dictionary(Of String, Integer) = dt.MyColumnHeaders()

            Dim columnIndexes As New Dictionary(Of String, Integer)
            If headers.ContainsKey(_id) Then columnIndexes.Add("Id", headers(_id))
            If headers.ContainsKey(_code) Then columnIndexes.Add("Code", headers(_code))
            If headers.ContainsKey(_tileGroup) Then columnIndexes.Add("TileGroup", headers(_tileGroup))
            If headers.ContainsKey(_command) Then columnIndexes.Add("Command", headers(_command))

            If headers.ContainsKey(_securityKey) Then columnIndexes.Add("SecurityKey", headers(_securityKey))
            If headers.ContainsKey(_dataAccessGroup) Then columnIndexes.Add("DataAccessGroup", headers(_dataAccessGroup))
            ' The colours fall back to columns literally named BackColor or ForeColor. For
            ' example, if _backColor is "Colour" and no such column exists but "BackColor" sits at
            ' index 3, the key BackColor maps to 3.
            If headers.ContainsKey(_backColor) Then
                columnIndexes.Add("BackColor", headers(_backColor))
            ElseIf headers.ContainsKey("BackColor") Then
                columnIndexes.Add("BackColor", headers("BackColor"))
            End If

            If headers.ContainsKey(_foreColor) Then
                columnIndexes.Add("ForeColor", headers(_foreColor))
            ElseIf headers.ContainsKey("ForeColor") Then
                columnIndexes.Add("ForeColor", headers("ForeColor"))
            End If

            If headers.ContainsKey(_text) Then columnIndexes.Add("Text", headers(_text))
            If headers.ContainsKey(_imageId) Then columnIndexes.Add("ImageId", headers(_imageId))
            If headers.ContainsKey(_textA1) Then columnIndexes.Add("TextA1", headers(_textA1))
            If headers.ContainsKey(_textA2) Then columnIndexes.Add("TextA2", headers(_textA2))
            If headers.ContainsKey(_textB1) Then columnIndexes.Add("TextB1", headers(_textB1))
            If headers.ContainsKey(_textB2) Then columnIndexes.Add("TextB2", headers(_textB2))
            If headers.ContainsKey(_tileSize) Then columnIndexes.Add("TileSize", headers(_tileSize))
            Dim lst As List(Of TileInfo) = TileInfo.CreateTileInfos(dt, columnIndexes)

            Extensions.TileControlExtentions.PopulateTiles(TileControl1, lst)
            ' The layout is restored after PopulateTiles, so the saved arrangement is applied to
            ' the rebuilt tiles. An empty layout keeps the populated order.
            If Not String.IsNullOrEmpty(_tileLayout) Then
                TileControl1.RestoreLayoutFromString(_tileLayout)
            End If

            _isLoading = False
        End If

    End Sub

    ''' <summary>
    ''' The title becomes the control text, and item borders are made transparent. Group captions
    ''' are hidden when there is exactly one group, which overrides the restored ShowGroupText
    ''' setting; with any other group count, that setting is kept.
    ''' </summary>
    Public Sub DecorateGadget()
        TileControl1.Text = _title

        TileControl1.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        TileControl1.AppearanceItem.Normal.BorderColor = Color.Transparent

        Me.TileControl1.Text = Me.Title

        If TileControl1.Groups.Count = 1 Then
            TileControl1.ShowGroupText = False
        End If

    End Sub

    Private Sub TileControl1_AfterCheckNode(ByVal sender As Object, ByVal e As TileItemEventArgs) Handles TileControl1.ItemCheckedChanged
    End Sub

    ''' <summary>
    ''' The click is ignored while tiles load or before any settings exist.
    ''' </summary>
    Private Sub TileControl1_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraEditors.TileItemEventArgs) Handles TileControl1.ItemClick
        If _isLoading OrElse _settings Is Nothing OrElse TileControl1 Is Nothing Then
            Exit Sub
        End If
        RunSelectChangedCommand(e.Item)
    End Sub

    Private Sub TileControl1_ItemDoubleClick(ByVal sender As Object, ByVal e As TileItemEventArgs) Handles TileControl1.ItemDoubleClick
        If _isLoading OrElse _settings Is Nothing OrElse TileControl1 Is Nothing Then
            Exit Sub
        End If
        TileControl1_DoubleClick(e.Item)

    End Sub

    Private Sub TileControl1_FocusedNodeChanged(ByVal sender As Object, ByVal e As TileItemEventArgs) Handles TileControl1.SelectedItemChanged
    End Sub

    ''' <summary>
    ''' Runs _selectCommand using the parameter dictionary held in the Tag of the TileInfo that sits
    ''' in the tile's Tag. A tile without a TileInfo does nothing. If the TileInfo's Tag is not a
    ''' Dictionary(Of String, String), the command still runs, with param set to Nothing.
    ''' </summary>
    Private Sub RunSelectChangedCommand(selectedTile As TileItem)
        If selectedTile Is Nothing Then Exit Sub

        If Not String.IsNullOrWhiteSpace(_selectCommand) Then
            'run cm here
            Dim tileInfo As TileInfo = TryCast(selectedTile.Tag, TileInfo)
            If tileInfo Is Nothing Then
                Exit Sub
            End If
            Dim param As Dictionary(Of String, String) = TryCast(tileInfo.Tag, Dictionary(Of String, String))
            PrepareAndRunCommand(_selectCommand, param)
        Else
            Exit Sub
        End If

    End Sub
    ''' <summary>
    ''' Mirrors RunSelectChangedCommand, but runs _doubleClickCommand instead of _selectCommand.
    ''' </summary>
    Private Sub TileControl1_DoubleClick(selectedTile As TileItem)
        If selectedTile Is Nothing Then Exit Sub

        If Not String.IsNullOrWhiteSpace(_doubleClickCommand) Then
            'run cm here
            Dim tileInfo As TileInfo = TryCast(selectedTile.Tag, TileInfo)
            If tileInfo Is Nothing Then
                Exit Sub
            End If
            Dim param As Dictionary(Of String, String) = TryCast(tileInfo.Tag, Dictionary(Of String, String))
            PrepareAndRunCommand(_doubleClickCommand, param)
        Else
            Exit Sub
        End If

    End Sub
#End Region

End Class

#Region "Layout Item"
''' <summary>
''' Wraps the gadget for the dashboard layout and supplies its icon and localized name. GetGadget
''' returns Nothing when the hosted control is not a TileGadget.
''' </summary>
Public Class TileGadgetLayoutItem
    Inherits GadgetLayoutItem
    Public Function GetGadget() As TileGadget
        Return TryCast(Me.controlCore, TileGadget)
    End Function
    Protected Overrides Function GetGadgetIcon() As System.Drawing.Image
        Return ResImg_DX("actions/selectall", 16)
    End Function

    Protected Overrides Function GetGadgetName() As String
        Return ResStr("Tile Gadget")
    End Function

End Class
#End Region
End Namespace
