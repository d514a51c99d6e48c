' Shows a data table as a DevExpress WinExplorer item list on a dashboard gadget, and lets a
' layout item pick which columns give each item its text, description, group and image. LoadGadget
' and RefreshGadget both call LoadDataToGrid and then DecorateGadget. The first reads the rows,
' adds an image-index column and binds the table; the second maps the configured column names onto
' the view's column set. RestoreSettingFromXML and the layout item's properties write the same
' private fields, and SaveSettingsToXML persists them. Clicking an item runs the configured select
' command with the focused row's values.
Imports System.Collections.Generic
Imports System.Data
Imports System.Drawing
Imports System.Runtime.CompilerServices
Imports System.Windows.Forms
Imports System.Xml.Linq
Imports DevExpress.Utils
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraGrid.Views.WinExplorer
Imports velvatix.BO
Imports velvatix.Helper
Imports velvatix.UI.Extensions

Namespace Dashboard
Partial Public Class ListGadget
    Inherits UCGadget

    ''' <summary>
    ''' Style applied to the view by DecorateGadget and saved as an integer; a restore without a
    ''' saved value uses Content rather than this Default.
    ''' </summary>
    Friend _displayMode As WinExplorerViewStyle = WinExplorerViewStyle.Default

    ''' <summary>
    ''' Column names looked up by name in the bound table; a name the table lacks clears that part
    ''' of the view's column set.
    ''' </summary>
    Friend _TextColumn As String = "Text"
    Friend _DescriptionColumn As String = "Description"
    Friend _GroupColumn As String = String.Empty

    ''' <summary>
    ''' Names of table columns for each image size. Only _ExtraLarge is read when images are loaded;
    ''' DecorateGadget binds each size to the column named with "_idx" appended.
    ''' </summary>
    Friend _Small As String = String.Empty
    Friend _Medium As String = String.Empty
    Friend _Large As String = String.Empty
    Friend _ExtraLarge As String = String.Empty

    ''' <summary>
    ''' Item width pushed to the Small, List, Tiles, Medium and Large view styles on restore; -1 is
    ''' also the restore default.
    ''' </summary>
    Friend _ItemWidth As Integer = -1

    Public Sub New(ByVal id As String)
        InitializeComponent()

        If String.IsNullOrWhiteSpace(id) Then
            ' A blank id marks a new gadget and gets a random hash-based id, which may be
            ' negative, so the control name can read like "G-12345".
            _gadgetID = CStr(Guid.NewGuid().GetHashCode())
            _isNew = True
        Else
            _gadgetID = id
            _isNew = False
        End If
        Name = String.Format("G{0}", _gadgetID)
    End Sub

    Protected Overrides Function SaveSettingsToXML() As XElement
        Dim sett As XElement = MyBase.SaveSettingsToXML()
        sett.SetElementValue("_displayMode", CInt(_displayMode))
        sett.SetElementValue("_TextColumn", _TextColumn)
        sett.SetElementValue("_DescriptionColumn", _DescriptionColumn)
        sett.SetElementValue("_GroupColumn", _GroupColumn)
        sett.SetElementValue("_Small", _Small)
        sett.SetElementValue("_Medium", _Medium)
        sett.SetElementValue("_Large", _Large)
        sett.SetElementValue("_ExtraLarge", _ExtraLarge)
        sett.SetElementValue("_ItemWidth", _ItemWidth)
        ' A reset gadget stores an empty layout, so the next restore starts without a saved view
        ' layout.
        If Not _isReset Then
            Dim layout As String = WinExplorerView1.SaveLayoutToString()
            ' The view layout is stored compressed, and RestoreSettingFromXML decompresses it
            ' before use.
            sett.SetElementValue("_listLayout", Compressor.Compress(layout))
        Else
            sett.SetElementValue("_listLayout", String.Empty)
        End If
        Return sett
    End Function

    Protected Overrides Sub RestoreSettingFromXML(ByVal xmlStr As String)
        Try
            ' The base call fills _settings, which every lookup below reads. Any exception is
            ' logged and swallowed, so fields assigned before a failure keep their new values and
            ' later ones keep their old values.
            MyBase.RestoreSettingFromXML(xmlStr)

            _displayMode = StrUtilities.Nz(_settings.Descendants(XName.Get("_displayMode")).Value, CStr(WinExplorerViewStyle.Content)).ToInteger()
            _TextColumn = StrUtilities.Nz(_settings.Descendants(XName.Get("_TextColumn")).Value, "Text")
            _DescriptionColumn = StrUtilities.Nz(_settings.Descendants(XName.Get("_DescriptionColumn")).Value, "Description")
            _GroupColumn = StrUtilities.Nz(_settings.Descendants(XName.Get("_GroupColumn")).Value, String.Empty)

            _Small = StrUtilities.Nz(_settings.Descendants(XName.Get("_Small")).Value, String.Empty)
            _Medium = StrUtilities.Nz(_settings.Descendants(XName.Get("_Medium")).Value, String.Empty)
            _Large = StrUtilities.Nz(_settings.Descendants(XName.Get("_Large")).Value, String.Empty)
            _ExtraLarge = StrUtilities.Nz(_settings.Descendants(XName.Get("_ExtraLarge")).Value, String.Empty)
            ' Read as a string and assigned to an Integer field, so the value goes through an
            ' implicit conversion.
            _ItemWidth = StrUtilities.Nz(_settings.Descendants(XName.Get("_ItemWidth")).Value, CStr(-1))
            Dim listLayout As String = Compressor.Decompress(StrUtilities.Nz(_settings.Descendants(XName.Get("_listLayout")).Value, String.Empty))
            ' The saved layout is restored only in Content style, so other styles keep the view's
            ' current layout.
            If _displayMode = WinExplorerViewStyle.Content Then
                WinExplorerView1.RestoreLayoutFromString(listLayout)
            End If
            WinExplorerView1.OptionsViewStyles.Small.ItemWidth = _ItemWidth
            WinExplorerView1.OptionsViewStyles.List.ItemWidth = _ItemWidth
            WinExplorerView1.OptionsViewStyles.Tiles.ItemWidth = _ItemWidth
            WinExplorerView1.OptionsViewStyles.Medium.ItemWidth = _ItemWidth
            WinExplorerView1.OptionsViewStyles.Large.ItemWidth = _ItemWidth
        Catch ex As Exception
            TextLogger.Log(ex)
        End Try
    End Sub

    Public Overrides Sub LoadGadget()
        Try
            ' The cursor is reset after the outer Try, so it returns to Arrow even when loading
            ' fails.
            Cursor = Cursors.WaitCursor
            If _settings Is Nothing Then
                ' Settings are fetched only when none are held yet, so later loads reuse the
                ' settings already in memory.
                Me.ReadGadgetSettingFromRFMSC(GadgetID)
            End If
            Try
                LoadDataToGrid()
                DecorateGadget()
            Catch ex As Exception
                ' A failure while loading or decorating resets the layout, and the steps below
                ' still run.
                ResetLayout()
            End Try
            ' ShowSelector is a base setting not held in a field here; when it is absent, "false"
            ' is used and checkboxes are hidden.
            Dim showSelector As Boolean = CBool(StrUtilities.Nz(_settings.Descendants(XName.Get("ShowSelector")).Value, "false"))
            WinExplorerView1.OptionsView.ShowCheckBoxes = showSelector

            WinExplorerView1.BorderStyle = BorderStyles.NoBorder
            GadgetRootPanel.BorderStyle = CType(_borderStyle, DevExpress.XtraEditors.Controls.BorderStyles)
        Catch ex As Exception
            TextLogger.Log(ex)
            SendMsg(ex)
        End Try
        Cursor = Cursors.Arrow
    End Sub

    ''' <summary>
    ''' Works like LoadGadget but never fetches settings, so it relies on _settings already being
    ''' filled.
    ''' </summary>
    Public Overrides Sub RefreshGadget()
        Try
            Cursor = Cursors.WaitCursor
            Try
                LoadDataToGrid()
                DecorateGadget()
            Catch ex As Exception
                ResetLayout()
            End Try
            Dim showSelector As Boolean = CBool(StrUtilities.Nz(_settings.Descendants(XName.Get("ShowSelector")).Value, "false"))
            WinExplorerView1.OptionsView.ShowCheckBoxes = showSelector
            GadgetRootPanel.BorderStyle = CType(_borderStyle, DevExpress.XtraEditors.Controls.BorderStyles)
        Catch ex As Exception
            TextLogger.Log(ex)
            SendMsg(ex)
        End Try
        Cursor = Cursors.Arrow
    End Sub

    Private Sub DecorateGadget()
        WinExplorerView1.BorderStyle = BorderStyles.NoBorder
        Try
            ' If setting the style fails, HTML text is turned off instead of leaving the view half
            ' configured.
            WinExplorerView1.OptionsView.Style = _displayMode
            WinExplorerView1.OptionsView.AllowHtmlText = True
        Catch ex As Exception
            WinExplorerView1.OptionsView.AllowHtmlText = False
        End Try

        Dim dt As DataTable
        dt = TryCast(GridControl1.DataSource, DataTable)
        ' Mapping needs a bound DataTable and populated view columns. Columns are fetched by the
        ' table's column index, so view column order must match table column order.
        If dt IsNot Nothing AndAlso WinExplorerView1.Columns.Count > 0 Then
            Dim columnNames As Dictionary(Of String, Integer) = dt.MyColumns()
            Dim key As String = String.Empty

            key = _DescriptionColumn
            If Not String.IsNullOrWhiteSpace(key) AndAlso columnNames.ContainsKey(key) Then
                WinExplorerView1.ColumnSet.DescriptionColumn = WinExplorerView1.Columns(columnNames(key))
            Else
                WinExplorerView1.ColumnSet.DescriptionColumn = Nothing
            End If

            key = _TextColumn
            If Not String.IsNullOrWhiteSpace(key) AndAlso columnNames.ContainsKey(key) Then
                WinExplorerView1.ColumnSet.TextColumn = WinExplorerView1.Columns(columnNames(key))
            Else
                WinExplorerView1.ColumnSet.TextColumn = Nothing
            End If

            key = _GroupColumn
            If Not String.IsNullOrWhiteSpace(key) AndAlso columnNames.ContainsKey(key) Then
                WinExplorerView1.ColumnSet.GroupColumn = WinExplorerView1.Columns(columnNames(key))
            Else
                WinExplorerView1.ColumnSet.GroupColumn = Nothing
            End If

            ' Image columns are looked up by name plus "_idx". For example, _ExtraLarge "Photo"
            ' binds to "Photo_idx", the column built by BuildImageListsFromDataTable. An empty
            ' name looks for a column named just "_idx".
            key = _ExtraLarge & "_idx"
            If columnNames.ContainsKey(key) Then
                WinExplorerView1.ColumnSet.ExtraLargeImageIndexColumn = WinExplorerView1.Columns(columnNames(key))
            Else
                WinExplorerView1.ColumnSet.ExtraLargeImageIndexColumn = Nothing
            End If

            key = _Large & "_idx"
            If columnNames.ContainsKey(key) Then
                WinExplorerView1.ColumnSet.LargeImageIndexColumn = WinExplorerView1.Columns(columnNames(key))
            Else
                WinExplorerView1.ColumnSet.LargeImageIndexColumn = Nothing
            End If

            key = _Medium & "_idx"
            If columnNames.ContainsKey(key) Then
                WinExplorerView1.ColumnSet.MediumImageIndexColumn = WinExplorerView1.Columns(columnNames(key))
            Else
                WinExplorerView1.ColumnSet.MediumImageIndexColumn = Nothing
            End If

            key = _Small & "_idx"
            If columnNames.ContainsKey(key) Then
                WinExplorerView1.ColumnSet.SmallImageIndexColumn = WinExplorerView1.Columns(columnNames(key))
            Else
                WinExplorerView1.ColumnSet.SmallImageIndexColumn = Nothing
            End If
        End If
    End Sub

    Private Sub BuildImageListsFromDataTable(ByVal dt As DataTable)
        If dt Is Nothing Then
        Else
            Dim columnNames As Dictionary(Of String, Integer) = dt.MyColumns()
            Dim imageColumn As String

            imageColumn = _ExtraLarge
            ' noImg is passed to each file-image lookup along with the file name.
            Dim noImg As Image = ResourceProxy.GetImg("Picture256", Nothing)

            ' One 256x256 collection is built and shared by all four image sizes.
            Dim eImages As New ImageCollection(True)
            eImages.ImageSize = New Size(256, 256)
            If Not String.IsNullOrWhiteSpace(imageColumn) AndAlso columnNames.ContainsKey(imageColumn) Then
                Dim imgColIdx As Integer = columnNames(imageColumn)
                Dim imgColIdxName As String = imageColumn & "_idx"
                ' If the index column already exists, nothing is rebuilt and the view's image
                ' lists are left as they were.
                If Not columnNames.ContainsKey(imgColIdxName) Then
                    Dim c As DataColumn = dt.Columns.Add(imgColIdxName, GetType(Integer))
                    c.DefaultValue = 0
                    Dim lst As New List(Of String)
                    ' Each distinct cell string gets one image, and the row stores that image's
                    ' position. For example, rows "a", "b", "a" get indices 0, 1, 0 and the
                    ' collection holds two images.
                    For Each dr As DataRow In dt.Rows
                        Dim imgStr As String = dr(imgColIdx).ToString()
                        If Not lst.Contains(imgStr) Then
                            lst.Add(imgStr)
                            eImages.AddImage(FileRepository.GetFileImage(imgStr, noImg), imgStr)
                        End If
                        dr(imgColIdxName) = lst.IndexOf(imgStr)
                    Next
                    WinExplorerView1.ExtraLargeImages = eImages
                    WinExplorerView1.LargeImages = eImages
                    WinExplorerView1.MediumImages = eImages
                    WinExplorerView1.SmallImages = eImages
                End If
            End If
        End If
    End Sub

    Private Sub LoadDataToGrid()
        Dim dt As DataTable
        ' The query path is taken only when no template is set and a query id exists; otherwise
        ' data is read for the gadget's DataRange.
        If String.IsNullOrWhiteSpace(_template) AndAlso Not (String.IsNullOrEmpty(_qdID)) Then
            dt = ReadQDData()
        Else
            dt = ReadData(Me.DataRange, True)
        End If
        If dt IsNot Nothing Then
            ' The image-index column is added before binding, inside one data update, so the view
            ' sees the finished table once.
            WinExplorerView1.BeginDataUpdate()
            BuildImageListsFromDataTable(dt)
            If WinExplorerView1.Columns.Count > 0 Then
                ' Once the view has columns, they are kept rather than regenerated from the new
                ' table.
                WinExplorerView1.OptionsBehavior.AutoPopulateColumns = False
            End If
            GridControl1.DataSource = dt
            WinExplorerView1.EndDataUpdate()
        End If
    End Sub

    Friend Overrides Sub AssignDataSourceToCmdArgs(ByVal pArgs As velvatixCmdArgs)
        If pArgs Is Nothing Then
        Else
            ' The rows keep the list's columns (a row cannot be added to a table of other columns).
            Dim source As DataTable = TryCast(GridControl1.DataSource, DataTable)
            ' Without a bound table, the result is an empty table named by GadgetCode with no
            ' columns.
            Dim dt As DataTable = If(source Is Nothing, New DataTable(Me.GadgetCode), source.Clone())
            Dim selRange As String = pArgs.GetValueByKey("range", String.Empty)
            ' "Y"/"Selected" copies the selected rows, "N"/"UnSelected" copies the rest, and any
            ' other range leaves the table empty. pArgs._bo is set in every case.
            If selRange.MatchesRegExp("^Y$|^Selected$", True) Then
                'selected records
                Dim sRows As Integer() = WinExplorerView1.GetSelectedRows()
                For Each ri As Integer In sRows
                    ' Group rows have negative handles in the view and carry no DataRow, so they
                    ' are skipped.
                    If ri >= 0 Then
                        Dim dr As DataRow = WinExplorerView1.GetDataRow(ri)
                        dt.ImportRow(dr)
                    End If
                Next
            ElseIf selRange.MatchesRegExp("^N$|^UnSelected$", True) Then
                ' Walks data row indices only, so group rows are never copied.
                For i As Integer = 0 To WinExplorerView1.DataRowCount - 1
                    If Not (WinExplorerView1.IsRowSelected(i)) Then
                        Dim dr As DataRow = WinExplorerView1.GetDataRow(i)
                        dt.ImportRow(dr)
                    End If
                Next
            Else
                'ignore
            End If
            pArgs._bo = dt
        End If
    End Sub

    Private Sub WinExplorerView1_ItemClick(sender As Object, e As WinExplorerViewItemClickEventArgs) Handles WinExplorerView1.ItemClick
        ' Ignores clicks before settings are loaded or while the list is empty.
        If _settings Is Nothing OrElse WinExplorerView1 Is Nothing OrElse WinExplorerView1.RowCount = 0 Then Return
        If Not String.IsNullOrWhiteSpace(_selectCommand) Then
            Dim obj As Object = WinExplorerView1.GetFocusedRow()
            If obj Is Nothing Then Return
            ' The focused row is turned into a string dictionary and passed with the select
            ' command to PrepareAndRunCommand.
            Dim dd As Dictionary(Of String, String) = BOFactory.Obj2Dictionary(obj)
            PrepareAndRunCommand(_selectCommand, dd)
        End If
    End Sub
End Class

Public Class ListGadgetLayoutItem
    Inherits GadgetLayoutItem

    Public Function GetGadget() As ListGadget
        ' Returns Nothing when the hosted control is not a ListGadget, and the properties below
        ' would then throw.
        Return TryCast(controlCore, ListGadget)
    End Function

    Protected Overrides Function GetGadgetIcon() As System.Drawing.Image
        Return ResourceProxy.GetImg("btnBullet", Nothing)
    End Function

    Protected Overrides Function GetGadgetName() As String
        Return SatResourceProxy.ResStr("List Gadget")
    End Function

    Public Property DescriptionColumn() As String
        Get
            Return GetGadget()._DescriptionColumn
        End Get
        Set(ByVal value As String)
            ' A null or empty value becomes "Description", matching the field default. The change
            ' takes effect on the next load or refresh, when DecorateGadget runs.
            value = StrUtilities.Nz(value, "Description")
            If GetGadget()._DescriptionColumn <> value Then
                GetGadget()._DescriptionColumn = value
            End If
        End Set
    End Property

    Public Property TextColumn() As String
        Get
            Return GetGadget()._TextColumn
        End Get
        Set(ByVal value As String)
            value = StrUtilities.Nz(value, "Text")
            If GetGadget()._TextColumn <> value Then
                GetGadget()._TextColumn = value
            End If
        End Set
    End Property

    Public Property GroupColumn() As String
        Get
            Return GetGadget()._GroupColumn
        End Get
        Set(ByVal value As String)
            ' An empty group column clears grouping the next time DecorateGadget runs.
            value = StrUtilities.Nz(value, String.Empty)
            If GetGadget()._GroupColumn <> value Then
                GetGadget()._GroupColumn = value
            End If
        End Set
    End Property

    Public Property ViewStyle() As WinExplorerViewStyle
        Get
            ' Reads and writes the view directly, not _displayMode. The style chosen here is
            ' therefore not saved and is replaced by _displayMode on the next load or refresh.
            Return GetGadget().WinExplorerView1.OptionsView.Style
        End Get
        Set(ByVal value As WinExplorerViewStyle)
            If GetGadget().WinExplorerView1.OptionsView.Style <> value Then
                GetGadget().WinExplorerView1.OptionsView.Style = value
            End If
        End Set
    End Property

End Class

End Namespace
