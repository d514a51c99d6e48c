' Edits one DevExpress tile item (its text elements, background colour and size) together with the
' tile record behind it (command and data access group), loading from XML handed in or from a
' .tile file. A constructor stores either XML or a tile record. Load then calls ReadXml and
' UpdateListBox, which may replace the designer's TileItem1 with the restored item. The list box
' mirrors TileItem1.Elements index for index, and the property grid edits whichever element is
' selected. Save serialises TileItem1 into _tileXml. It then either updates the existing record
' through SavePin or creates a new one, and appends the tile record's XML.
Imports DevExpress.XtraEditors
Imports System.Linq
Imports velvatix.Helper
Imports velvatix.UI.Extensions

Public Class TileElementDialog

    ''' <summary>
    ''' Public, and replaced with the serialised tile on Save and Save As, so it carries the result
    ''' out of the dialog.
    ''' </summary>
    Public _tileXml As XElement

    ''' <summary>
    ''' Group name read from the loaded XML and passed to SaveTileItemToXML and UpdatePinShortCmd;
    ''' it stays empty when nothing was loaded.
    ''' </summary>
    Private _group As String = String.Empty
    ''' <summary>
    ''' When set, Save updates this existing record; when Nothing, Save creates a new record. Size
    ''' and command edits are copied into it as they happen.
    ''' </summary>
    Public _tileInfo As UI.Apps.TileInfo

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' The XML is only parsed later, in ReadXml during Load.
    ''' </summary>
    Public Sub New(pTileXml As XElement)

        ' This call is required by the designer.
        InitializeComponent()
        _tileXml = pTileXml

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' No XML is kept, so ReadXml returns at once and the designer's TileItem1 is edited.
    ''' </summary>
    Public Sub New(pTileInfo As Apps.TileInfo)

        ' This call is required by the designer.
        InitializeComponent()
        _tileInfo = pTileInfo
        Me.CommandTextEdit1.Text = _tileInfo.Command
    End Sub


    ''' <summary>
    ''' Size items are added first because ReadXml sets cbeTileSize.EditValue. The list is filled
    ''' last because ReadXml may swap TileItem1.
    ''' </summary>
    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.cbeTileSize.Properties.Items.AddRange(System.Enum.GetValues(GetType(DevExpress.XtraEditors.TileItemSize)))

        Me.Text = SatResourceProxy.ResStr("Tile Elements")
        ReadXml()
        UpdateListBox()
    End Sub

    Private Sub ReadXml()
        If _tileXml Is Nothing Then
            Exit Sub
        End If
        ' Giving the border the back colour makes the border match the tile's fill.
        Dim loTileItem As DevExpress.XtraEditors.TileItem = _tileXml.RestoreTileItemFromXML(Nothing)
        If loTileItem IsNot Nothing Then
            loTileItem.AppearanceItem.Normal.BorderColor = loTileItem.AppearanceItem.Normal.BackColor
        End If
        ' VB's Value on a Descendants sequence reads the first Group element, or Nothing when
        ' there is none.
        _group = DNz(_tileXml.Descendants("Group").Value, String.Empty)
        ' The first "tile" element anywhere under the root rebuilds _tileInfo, replacing any
        ' record given to the constructor.
        Dim loEle As XElement = _tileXml.Descendants("tile").FirstOrDefault
        If loEle IsNot Nothing Then
            _tileInfo = Apps.TileInfo.NewTileInfo(loEle)
            Me.CommandTextEdit1.Text = _tileInfo.Command
            Me.DAGTextEdit.Text = _tileInfo.DataAccessGroup
        End If
        If loTileItem IsNot Nothing Then
            ' The restored item replaces the contents of the first group. TileItem1 is reassigned
            ' so every later handler works on it.
            Me.TileControl1.Groups(0).Items.Clear()
            Me.TileControl1.Groups(0).Items.Add(loTileItem)
            Me.TileItem1 = loTileItem
            Me.cbeTileSize.EditValue = Me.TileItem1.ItemSize
            Me.TileControl1.ItemSize = 184

        End If
        ' This runs even when no item was restored, and then reads the current TileItem1.
        BackGroundColorEdit1.Color = TileItem1.AppearanceItem.Normal.BackColor

    End Sub

    Private Sub UpdateListBox()
        ListBox1.Items.Clear()

        ' List position equals element position, and the select, remove and grid handlers index
        ' TileItem1.Elements by ListBox1.SelectedIndex.
        For Each item As DevExpress.XtraEditors.TileItemElement In TileItem1.Elements
            ListBox1.Items.Add(item)
        Next
    End Sub

    Private Sub ListBox1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ListBox1.SelectedIndexChanged
        Dim Index As Integer = ListBox1.SelectedIndex

        If Index >= 0 Then
            Dim element As DevExpress.XtraEditors.TileItemElement = TileItem1.Elements(Index)
            PropertyGridControl1.SelectedObject = element
        End If
    End Sub

    Private Sub btnAdd_Click(sender As System.Object, e As System.EventArgs) Handles btnAdd.Click
        Dim element As New DevExpress.XtraEditors.TileItemElement()
        ' The count is taken before adding, so with three elements the new one is named "Element
        ' 3".
        element.Text = String.Format("Element {0}", TileItem1.Elements.Count)
        TileItem1.Elements.Add(element)

        UpdateListBox()
        ' Selecting the new entry raises SelectedIndexChanged, which shows it in the property
        ' grid.
        ListBox1.SelectedIndex = TileItem1.Elements.IndexOf(element)
    End Sub

    Private Sub btnRemove_Click(sender As System.Object, e As System.EventArgs) Handles btnRemove.Click


        Dim Index As Integer = ListBox1.SelectedIndex

        If Index >= 0 Then
            TileItem1.Elements.RemoveAt(Index)

            UpdateListBox()
            If ListBox1.Items.Count > 0 Then
                ' This keeps the same position or falls back to the last entry. For example,
                ' removing index 2 of three leaves two entries and selects index 1.
                ListBox1.SelectedIndex = Math.Min(Index, ListBox1.Items.Count - 1)
            End If
        End If

    End Sub


    Private Sub PropertyGridControl1_CellValueChanged(sender As Object, e As DevExpress.XtraVerticalGrid.Events.CellValueChangedEventArgs) Handles PropertyGridControl1.CellValueChanged
        ' Rebuilding the list shows edited element text, but clearing it drops the selection, so
        ' the index is cached and restored.
        Dim cacheIndex As Integer = ListBox1.SelectedIndex
        UpdateListBox()
        ListBox1.SelectedIndex = cacheIndex

    End Sub

    Private Sub btnSave_Click(sender As System.Object, e As System.EventArgs) Handles btnSave.Click
        Try


            ' _tileXml is replaced first; the tile record's XML is appended to it afterwards.
            _tileXml = TileItem1.SaveTileItemToXML(_group)
            If _tileInfo IsNot Nothing Then
                ' SavePin rebuilds _tileInfo from the stored record, so the appended XML reflects
                ' what was saved.
                SavePin()

                _tileXml.Add(_tileInfo.TileInfoToXML)

            Else
                ' With no record, a new one is created from the tile XML and the data access group
                ' text, then read back by its line number.
                Dim goADAT = BO.Apps.ADAT.CreateAndSaveADAT(_tileXml, Me.DAGTextEdit.Text)
                Dim loADATInfo = BO.Apps.ADATInfoList.GetADATInfo(goADAT.LineNo)
                _tileInfo = Apps.TileInfo.NewTileInfo(loADATInfo)

                _tileXml.Add(_tileInfo.TileInfoToXML)
            End If
            ' Reached only without an exception; setting DialogResult closes a modally shown form,
            ' while errors leave it open.
            Me.DialogResult = DialogResult.OK

        Catch ex As Exception
            MsgBox.ShowError(ex)
        End Try
    End Sub

    Private Sub SavePin()
        Dim godatIns = BO.Apps.ADAT.GetADAT(_tileInfo.Code.ToInteger)
        ' For system tiles, the tile Id is stored in DataType.
        If _tileInfo.IsSystemTile() Then
            godatIns.DataType = _tileInfo.Id
        End If
        Dim longArgs As Helper.velvatixCmdArgs = Helper.velvatixCmdArgs.NewArgsFromURLLink(Me.CommandTextEdit1.Text)
        godatIns.UpdatePinShortCmd(longArgs, _group, False, Me.DAGTextEdit.Text)
        ' The cache is cleared before the record is read back by line number to rebuild _tileInfo.
        BO.Apps.ADATInfoList.InvalidateCache()
        Dim loADATInfo = BO.Apps.ADATInfoList.GetADATInfo(godatIns.LineNo)
        _tileInfo = Apps.TileInfo.NewTileInfo(loADATInfo)
    End Sub

    Private Sub btnOpen_Click(sender As System.Object, e As System.EventArgs) Handles btnOpen.Click
        Try


            Dim fName As String = FileName.AskImportFileName("Tile Layout", "*.tile", SatResourceProxy.ResStr("Select the tile layout file"), Helper.FileRepository.GetLayOutFolder)
            ' A cancelled or empty choice changes nothing. Parse errors fall to the Catch and
            ' leave the current tile in place.
            If String.IsNullOrEmpty(fName) = False Then
                Dim XmlStr As String = My.Computer.FileSystem.ReadAllText(fName)
                _tileXml = XElement.Parse(XmlStr)
                ReadXml()
                UpdateListBox()

            End If
        Catch ex As Exception
            MsgBox.ShowError(ex)
        End Try
    End Sub

    Private Sub TileItem1_ItemClick(sender As Object, e As TileItemEventArgs) Handles TileItem1.ItemClick
        ' Clicking the tile puts the whole TileControl, not an element, in the property grid.
        PropertyGridControl1.SelectedObject = TileControl1
    End Sub

    Private Sub SimpleButton1_Click(sender As System.Object, e As System.EventArgs) Handles btnSaveAs.Click
        Try


            ' The tile is serialised before the prompt, and DialogResult is set even when no file
            ' name is entered.
            _tileXml = TileItem1.SaveTileItemToXML(_group)
            Dim fName As String = FileName.AskSaveAsFile("Tile  files (*.tile)|*.tile", "Select / enter the file name to save data into", "")
            If String.IsNullOrWhiteSpace(fName) = False Then
                My.Computer.FileSystem.WriteAllText(fName, _tileXml.ToString, False)

            End If

            Me.DialogResult = DialogResult.OK

        Catch ex As Exception
            MsgBox.ShowError(ex)
        End Try
    End Sub

    Private Sub BackGroundColorEdit1_EditValueChanged(sender As System.Object, e As System.EventArgs) Handles BackGroundColorEdit1.EditValueChanged
        TileItem1.AppearanceItem.Normal.BackColor = BackGroundColorEdit1.Color
    End Sub


    Private Sub cbeTileSize_EditValueChanged(sender As System.Object, e As System.EventArgs) Handles cbeTileSize.EditValueChanged
        ' EditValue is an Object compared against each enum member. Nothing or any other value
        ' falls to Default, and every branch copies the result into _tileInfo when one exists.
        Dim value = Me.cbeTileSize.EditValue
        If value = DevExpress.XtraEditors.TileItemSize.Large Then
            TileItem1.ItemSize = DevExpress.XtraEditors.TileItemSize.Large
            If Me._tileInfo IsNot Nothing Then
                Me._tileInfo.TileSize = TileItem1.ItemSize
            End If
        ElseIf value = DevExpress.XtraEditors.TileItemSize.Medium Then
            TileItem1.ItemSize = DevExpress.XtraEditors.TileItemSize.Medium
            If Me._tileInfo IsNot Nothing Then
                Me._tileInfo.TileSize = TileItem1.ItemSize
            End If
        ElseIf value = DevExpress.XtraEditors.TileItemSize.Small Then
            TileItem1.ItemSize = DevExpress.XtraEditors.TileItemSize.Small
            If Me._tileInfo IsNot Nothing Then
                Me._tileInfo.TileSize = TileItem1.ItemSize
            End If
        ElseIf value = DevExpress.XtraEditors.TileItemSize.Wide Then
            TileItem1.ItemSize = DevExpress.XtraEditors.TileItemSize.Wide
            If Me._tileInfo IsNot Nothing Then
                Me._tileInfo.TileSize = TileItem1.ItemSize
            End If
        Else
            TileItem1.ItemSize = DevExpress.XtraEditors.TileItemSize.Default
            If Me._tileInfo IsNot Nothing Then
                Me._tileInfo.TileSize = TileItem1.ItemSize
            End If
        End If

    End Sub

    Private Sub CommandTextEdit1_EditValueChanged(sender As System.Object, e As System.EventArgs) Handles CommandTextEdit1.EditValueChanged
        ' This keeps the record's command in step with the text box, which SavePin also parses on
        ' Save.
        If _tileInfo IsNot Nothing Then
            _tileInfo.Command = Me.CommandTextEdit1.Text
        End If

    End Sub


End Class
