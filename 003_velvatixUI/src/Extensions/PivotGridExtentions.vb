' Extension methods that let a DevExpress pivot grid translate its captions, keep its layout and
' collapsed state, and report the field values behind a clicked cell. SaveLayout, RestoreLayout
' and ResetLayout pick one of three stores (a layout file, the registry, or the RFMSC repository)
' from an argument or the module default, then hand off to private helpers for that store. Each
' helper writes or reads two pieces: the grid layout and the expanded/collapsed state. The string
' variants do the same work in memory, so a caller can hold the state itself. The popup handler
' adds field and grid commands that RouteCommand carries out, and the dictionary functions flatten
' a cell into field-name/value pairs.
Imports DevExpress.Utils.Menu
Imports DevExpress.XtraPivotGrid
Imports velvatix.Helper
Imports velvatix.Helper.SatResourceProxy
Imports velvatix.BO

Namespace Extensions
    ''' <summary>
    ''' All members are Friend to the assembly. The extension ones are called as if they were
    ''' instance methods of PivotGridControl or of the pivot event-argument types.
    ''' </summary>
    Friend Module PivotGridExtentions

        ''' <summary>
        ''' Store used when a caller passes LayoutKeeper.NA, which is also the default argument. It
        ''' is a public mutable field, so setting it once changes where every later default save,
        ''' restore and reset goes.
        ''' </summary>
        Public _layoutRepository As LayoutKeeper = LayoutKeeper.LocalFile
        ''' <summary>
        ''' Prefix shared by the file subfolder name, the repository keys and the repository lookup
        ''' group. Changing it makes layouts saved under the old value unreachable.
        ''' </summary>
        Public Const RF_LayoutCode As String = "Pivot"
        ''' <summary>
        ''' Translate Pivotgrid
        ''' </summary>
        ''' <param name="pGrid"></param>
        ''' <remarks></remarks>
        <System.Runtime.CompilerServices.Extension()> _
        Public Sub Translate(ByVal pGrid As PivotGridControl)
            ' in PivotGrid
            For Each vCol As PivotGridField In pGrid.Fields
                ' Each field's caption is replaced by the resource string looked up by its
                ' FieldName, not by its current caption, so running this twice gives the same
                ' result.
                vCol.Caption = ResStr(vCol.FieldName)
            Next
        End Sub


        ''' <summary>
        ''' Saves the grid's layout and collapsed state under pLayoutCode in the chosen store. Any
        ''' exception is logged and swallowed, so the caller gets no sign that the save failed.
        ''' </summary>
        <System.Runtime.CompilerServices.Extension()>
        Public Sub SaveLayout(ByVal PivotGrid As Global.DevExpress.XtraPivotGrid.PivotGridControl, ByVal pLayoutCode As String, Optional ByVal persistent As LayoutKeeper = LayoutKeeper.NA)
            Try
                ' NA means "use the module default". Any other value besides EntityDB and Registry
                ' falls to the file branch below.
                If (persistent = LayoutKeeper.NA) Then persistent = _layoutRepository
                Select Case persistent
                    Case LayoutKeeper.EntityDB
                        SaveLayoutToEntityDB(PivotGrid, pLayoutCode)
                    Case LayoutKeeper.Registry
                        SaveLayoutToRegistry(PivotGrid, pLayoutCode)
                    Case Else
                        SaveLayoutToFile(PivotGrid, pLayoutCode)
                End Select
            Catch ex As Exception
                ' A failure in the second half of a helper (the collapsed state) can leave the
                ' layout already written while the state is not.
                TextLogger.Log(ex)
            End Try

        End Sub

        ''' <summary>
        ''' Restore Layout from specified persistent source, or from default source retrieved from 
        ''' parameters if NA was specified as Repository
        ''' </summary>
        ''' <param name="PivotGrid">PivotGrid control to restore Layout in</param>
        ''' <param name="pLayoutCode">Layout Code</param>
        ''' <param name="persistent">Layout Repository</param>
        ''' <remarks></remarks>
        <System.Runtime.CompilerServices.Extension()>
        Public Sub RestoreLayout(ByVal PivotGrid As Global.DevExpress.XtraPivotGrid.PivotGridControl, ByVal pLayoutCode As String, Optional ByVal persistent As LayoutKeeper = LayoutKeeper.NA)
            Try
                ' Store resolution matches SaveLayout, so a layout is found only if both calls
                ' resolve to the same store.
                If (persistent = LayoutKeeper.NA) Then persistent = _layoutRepository
                ' Restoring a code that was never saved raises in the helper and ends up only in
                ' the log. The grid keeps whatever it was showing.
                Select Case persistent
                    Case LayoutKeeper.EntityDB
                        RestoreLayoutFromEntityDB(PivotGrid, pLayoutCode)
                    Case LayoutKeeper.Registry
                        RestoreLayoutFromRegistry(PivotGrid, pLayoutCode)
                    Case Else
                        RestoreLayoutFromFile(PivotGrid, pLayoutCode)
                End Select
            Catch ex As Exception
                TextLogger.Log(ex)
            End Try
        End Sub


        ''' <summary>
        ''' Reset (delete) Layout 
        ''' </summary>
        ''' <param name="PivotGrid"></param>
        ''' <param name="pLayoutCode"></param>
        ''' <param name="persistent"></param>
        ''' <remarks></remarks>
        <System.Runtime.CompilerServices.Extension()>
        Public Sub ResetLayout(ByVal PivotGrid As Global.DevExpress.XtraPivotGrid.PivotGridControl, ByVal pLayoutCode As String, Optional ByVal persistent As LayoutKeeper = LayoutKeeper.NA)
            Try
                ' Only the layout entry is removed in each branch. The collapsed-state file or
                ' "_C" repository entry written by the save helpers is left in place.
                If (persistent = LayoutKeeper.NA) Then persistent = _layoutRepository
                Select Case persistent
                    Case LayoutKeeper.EntityDB
                        DeleteLayoutEntityDB(pLayoutCode)
                    Case LayoutKeeper.Registry
                        DeleteLayoutRegistry(pLayoutCode)
                    Case Else
                        DeleteLayoutFile(pLayoutCode)
                End Select
            Catch ex As Exception
                TextLogger.Log(ex)
            End Try
        End Sub

        ''' <summary>
        ''' Builds the path for code "Sales" as &lt;layout folder&gt;\Pivot\Sales.ppl. It creates
        ''' the Pivot subfolder first, so SaveLayoutToXml does not fail on a missing directory.
        ''' </summary>
        Private Function GetLayoutFileName(pLayoutCode As String) As String
            Dim s As String = My.Computer.FileSystem.CombinePath(FileRepository.GetLayOutFolder, RF_LayoutCode)
            If Not My.Computer.FileSystem.DirectoryExists(s) Then My.Computer.FileSystem.CreateDirectory(s)
            ' The literal "Pivot\" matches RF_LayoutCode only while that constant is "Pivot". The
            ' directory created above is built from the constant.
            Return My.Computer.FileSystem.CombinePath(FileRepository.GetLayOutFolder, String.Format("Pivot\{0}.ppl", pLayoutCode))
        End Function

        ''' <summary>
        ''' For code "Sales" the path is &lt;layout folder&gt;\Sales_collapse.ppl. This file sits
        ''' directly in the layout folder, not in the Pivot subfolder, and is shared by both the
        ''' file store and the registry store.
        ''' </summary>
        Private Function GetCollapseStateFileName(pLayoutCode As String) As String
            ' get collapse file
            Return My.Computer.FileSystem.CombinePath(FileRepository.GetLayOutFolder, pLayoutCode & "_collapse.ppl")

        End Function

        ''' <summary>
        ''' Registry key path under which the grid's layout for this code is written. One subkey is
        ''' used per layout code.
        ''' </summary>
        Private Function GetRegistryPath(pLayoutCode As String) As String
            Return String.Format("Northwind Software\Phoebus\Layouts\Pivot\{0}", pLayoutCode)
        End Function

        ''' <summary>
        ''' For code "Sales" this gives "Pivot_Sales". The collapsed state is stored under the same
        ''' key with "_C" appended, giving "Pivot_Sales_C".
        ''' </summary>
        Private Function Get_RFMSC_Key(pLayoutCode As String) As String
            Return String.Format("{0}_{1}", RF_LayoutCode, pLayoutCode)
        End Function

        ''' <summary>
        ''' The layout goes to XML and the collapsed state to a separate file. RestoreLayoutFromFile
        ''' reads the same two paths in the same order.
        ''' </summary>
        Private Sub SaveLayoutToFile(ByVal PivotGrid As Global.DevExpress.XtraPivotGrid.PivotGridControl, ByVal pLayoutCode As String)
            Dim layoutpath As String = GetLayoutFileName(pLayoutCode)
            PivotGrid.SaveLayoutToXml(layoutpath)
            Dim collapsePath As String = GetCollapseStateFileName(pLayoutCode)
            PivotGrid.SaveCollapsedStateToFile(collapsePath)
        End Sub

        Private Sub SaveLayoutToRegistry(ByVal PivotGrid As Global.DevExpress.XtraPivotGrid.PivotGridControl, ByVal pLayoutCode As String)
            Dim layoutpath As String = GetRegistryPath(pLayoutCode)
            PivotGrid.SaveLayoutToRegistry(layoutpath)
            ' Only the layout goes to the registry. The collapsed state still goes to the file
            ' system, so restoring from the registry also needs that file.
            Dim collapsePath As String = GetCollapseStateFileName(pLayoutCode)
            PivotGrid.SaveCollapsedStateToFile(collapsePath)
        End Sub

        ''' <summary>
        ''' Serializes the full layout into memory, turns it into a string, compresses that, and
        ''' stores it under the RFMSC key. The collapsed state then goes through the same steps
        ''' under its own key and lookup group.
        ''' </summary>
        Private Sub SaveLayoutToEntityDB(ByVal PivotGrid As Global.DevExpress.XtraPivotGrid.PivotGridControl, ByVal pLayoutCode As String)
            Dim vStream As New IO.MemoryStream
            PivotGrid.SaveLayoutToStream(vStream, DevExpress.Utils.OptionsLayoutBase.FullLayout)
            ' Rewinds after writing, because Stream2String reads from the current position.
            ' Without this, it would read from the end of the stream.
            vStream.Position = 0
            Dim layoutstr As String = GZip.Stream2String(vStream)
            Dim vRst As String = Compressor.Compress(layoutstr)
            Dim FRepo As New RFMSCRepository
            ' The lookup group RF_LayoutCode keeps pivot layouts together in the repository. The
            ' collapsed state below uses "Pivot_C" instead.
            FRepo.SaveToRepositoryWithLookup(Get_RFMSC_Key(pLayoutCode), vRst, False, RF_LayoutCode)
            'save_collapsed state
            Dim vState As IO.MemoryStream = New IO.MemoryStream
            PivotGrid.SaveCollapsedStateToStream(vState)
            vState.Position = 0
            layoutstr = GZip.Stream2String(vState)
            vRst = Compressor.Compress(layoutstr)
            FRepo.SaveToRepositoryWithLookup(Get_RFMSC_Key(pLayoutCode) & "_C", vRst, False, "Pivot_C")
            '' end collapsed state 
        End Sub

        ''' <summary>
        ''' The layout is applied before the collapsed state. Expansion state refers to field values
        ''' that exist only once the layout's fields are in place.
        ''' </summary>
        Private Sub RestoreLayoutFromFile(ByVal PivotGrid As Global.DevExpress.XtraPivotGrid.PivotGridControl, ByVal pLayoutCode As String)
            Dim layoutpath As String = GetLayoutFileName(pLayoutCode)
            PivotGrid.RestoreLayoutFromXml(layoutpath)

            ' restore collapsed state
            Dim state As String = GetCollapseStateFileName(pLayoutCode)
            ' A missing collapse file throws here, after the layout has already been applied.
            ' RestoreLayout then logs it.
            PivotGrid.LoadCollapsedStateFromFile(state)
        End Sub

        ''' <summary>
        ''' Mirrors RestoreLayoutFromFile, except that the layout comes from the registry key built
        ''' by GetRegistryPath.
        ''' </summary>
        Private Sub RestoreLayoutFromRegistry(ByVal PivotGrid As PivotGridControl, ByVal pLayoutCode As String)
            Dim layoutpath As String = GetRegistryPath(pLayoutCode)
            PivotGrid.RestoreLayoutFromRegistry(layoutpath)

            ' restore collapsed state
            Dim state As String = GetCollapseStateFileName(pLayoutCode)
            PivotGrid.LoadCollapsedStateFromFile(state)
        End Sub

        ''' <summary>
        ''' Reverses SaveLayoutToEntityDB. It loads each compressed string by key, decompresses it,
        ''' writes it into a memory stream, and feeds that stream to the grid.
        ''' </summary>
        Private Sub RestoreLayoutFromEntityDB(ByVal PivotGrid As Global.DevExpress.XtraPivotGrid.PivotGridControl, ByVal pLayoutCode As String)
            Dim vStr As String
            Dim layoutstr As String
            ' restore layout
            Dim FRepo As New RFMSCRepository
            ' The key must match the one built at save time. A missing entry surfaces as an
            ' exception from the load or decompress step.
            vStr = FRepo.LoadFromRepository(Get_RFMSC_Key(pLayoutCode), False)
            layoutstr = Compressor.Decompress(vStr)
            Using vMem As New IO.MemoryStream
                ' Flush pushes the buffered text into vMem, and the rewind lets the grid read from
                ' the start. Skipping either step would hand the grid an empty or exhausted
                ' stream.
                With New IO.StreamWriter(vMem) 'write the string to a stream
                    .Write(layoutstr)
                    .Flush()
                    vMem.Position = 0
                    PivotGrid.RestoreLayoutFromStream(vMem, DevExpress.Utils.OptionsLayoutBase.FullLayout)
                End With
            End Using

            ' restore collapsed state
            vStr = FRepo.LoadFromRepository(Get_RFMSC_Key(pLayoutCode) & "_C", False)
            ' Same decode path as the layout above, applied to the "_C" entry.
            layoutstr = Compressor.Decompress(vStr)
            Using vMem As New IO.MemoryStream
                With New IO.StreamWriter(vMem) 'write the string to a stream
                    .Write(layoutstr)
                    .Flush()
                    vMem.Position = 0
                    PivotGrid.LoadCollapsedStateFromStream(vMem)
                End With
            End Using
        End Sub


        ''' <summary>
        ''' Removes only the layout XML. The file is checked first, so resetting a code that was
        ''' never saved does nothing.
        ''' </summary>
        Private Sub DeleteLayoutFile(ByVal pLayoutCode As String)
            If My.Computer.FileSystem.FileExists(GetLayoutFileName(pLayoutCode)) Then _
                My.Computer.FileSystem.DeleteFile(GetLayoutFileName(pLayoutCode))
        End Sub

        Private Sub DeleteLayoutRegistry(ByVal pLayoutCode As String)
            ExceptionThower.BusinessRuleStop("not implemented yet")
        End Sub

        ''' <summary>
        ''' Deletes only the layout key. The "_C" collapsed-state entry stays in the repository.
        ''' </summary>
        Private Sub DeleteLayoutEntityDB(ByVal pLayoutCode As String)
            Dim FRepo As New RFMSCRepository
            FRepo.DeleteItem(Get_RFMSC_Key(pLayoutCode))
        End Sub


        ''' <summary>
        ''' Save Pivotlayout to string 
        ''' </summary>
        ''' <param name="PivotGrid"></param>
        ''' <remarks></remarks>
        <System.Runtime.CompilerServices.Extension()>
        Public Function SaveLayoutToString(ByVal PivotGrid As Global.DevExpress.XtraPivotGrid.PivotGridControl) As String
            ' Writes the layout with the grid's default layout options into memory and converts it
            ' to a string with Stream2String. RestoreLayoutFromString is the matching reader.
            Using vMem As New IO.MemoryStream
                PivotGrid.SaveLayoutToStream(vMem)
                Return GZip.Stream2String(vMem)
            End Using
        End Function

        ''' <summary>
        ''' Returns the collapsed state as Base64 text, so it can be kept anywhere a string fits.
        ''' RestoreCollapsedStateFromString decodes the same format.
        ''' </summary>
        <System.Runtime.CompilerServices.Extension()>
        Public Function SaveCollapsedStateToString(ByVal PivotGrid As Global.DevExpress.XtraPivotGrid.PivotGridControl) As String
            ' save collapsed state
            Using vMem As New IO.MemoryStream 'load the stream with the class
                PivotGrid.SaveCollapsedStateToStream(vMem)
                ' Rewinds to the start so ReadBytes returns the whole buffer. Left at the end,
                ' ReadBytes would return no bytes.
                vMem.Seek(0, System.IO.SeekOrigin.Begin)
                Dim vReader As New IO.BinaryReader(vMem)
                ' Base64 makes the binary state safe to hold as text. For example, 3 bytes of
                ' state become 4 characters.
                Return Convert.ToBase64String(vReader.ReadBytes(CInt(vMem.Length)))
            End Using
        End Function

        ''' <summary>
        ''' Restore Layout from string
        ''' </summary>
        ''' <param name="PivotGrid"></param>
        ''' <param name="pLayoutString"></param>
        ''' <remarks></remarks>
        <System.Runtime.CompilerServices.Extension()>
        Public Sub RestoreLayoutFromString(ByVal PivotGrid As Global.DevExpress.XtraPivotGrid.PivotGridControl, ByVal pLayoutString As String)
            ' Null, empty or whitespace-only input leaves the grid untouched.
            If String.IsNullOrWhiteSpace(pLayoutString) Then Exit Sub
            ' Turns on appearance and all column options in the layout settings before restoring,
            ' because these options govern which parts of a stored layout the grid applies.
            If Not PivotGrid Is Nothing Then
                With PivotGrid
                    With .OptionsLayout
                        .StoreAppearance = True
                        .Columns.StoreAllOptions = True
                    End With
                End With
            End If

            ' Unlike the store-based methods, nothing here is caught, so a malformed string throws
            ' to the caller. Flush and rewind are needed for the same reason as in
            ' RestoreLayoutFromEntityDB.
            Using vMem As New IO.MemoryStream
                With New IO.StreamWriter(vMem) 'write the string to a stream
                    .Write(pLayoutString)
                    .Flush()
                    vMem.Position = 0
                    PivotGrid.RestoreLayoutFromStream(vMem)
                End With
            End Using
        End Sub


        ''' <summary>
        ''' Accepts the Base64 text from SaveCollapsedStateToString. Invalid Base64 or bad state
        ''' data is logged, not thrown.
        ''' </summary>
        <System.Runtime.CompilerServices.Extension()>
        Public Sub RestoreCollapsedStateFromString(ByVal PivotGrid As Global.DevExpress.XtraPivotGrid.PivotGridControl, ByVal pState As String)
            Try
                ' Blank input is skipped before decoding, so an empty string never reaches
                ' FromBase64String.
                If String.IsNullOrWhiteSpace(pState) Then Exit Sub
                Dim vEncoded() As Byte = Convert.FromBase64String(pState)
                Using vMem As New IO.MemoryStream(vEncoded) 'load the stream with the class
                    vMem.Seek(0, System.IO.SeekOrigin.Begin)
                    PivotGrid.LoadCollapsedStateFromStream(vMem)
                End Using
            Catch ex As Exception
                TextLogger.Log(ex)
            End Try
        End Sub

        ''' <summary>
        ''' Public handler meant to be attached to a pivot grid's PopupMenuShowing event. It appends
        ''' items to the menu DevExpress is about to show, and each item's action is run later
        ''' through RouteCommand.
        ''' </summary>
        Public Sub Pivot_PopupMenuShowing(sender As Object, e As PopupMenuShowingEventArgs)

            Dim jMenu As DXSubMenuItem = e.Menu
            ' Field commands are added only when a header menu belongs to an actual field. Print
            ' and Properties below are added to every menu type.
            If e.MenuType = PivotGridMenuType.Header Then
                If Not e.Field Is Nothing Then
                    jMenu.Items.Add(New DXMenuItem(ResStr("Cell Format"), Sub() RouteCommand("CellFormat", e.Field),
                               ResourceProxy.GetImg("CellType", Nothing)) With {.BeginGroup = True})
                    jMenu.Items.Add(New DXMenuItem(ResStr("Conditional Format"), Sub() RouteCommand("ConditionalFormat", e.Field),
                    ResourceProxy.GetImg("BackColor", Nothing)))
                    jMenu.Items.Add(New DXMenuItem(ResStr("Field Property"), Sub() RouteCommand("FieldProperty", e.Field),
                               ResourceProxy.GetImg("Properties", Nothing)))
                    ' Expand All and Collapse All act on field values, so they are offered only
                    ' for fields in the row or column area. Data and filter areas do not get them.
                    If e.Field.Area = DevExpress.XtraPivotGrid.PivotArea.ColumnArea OrElse e.Field.Area = DevExpress.XtraPivotGrid.PivotArea.RowArea Then
                        jMenu.Items.Add(New DXMenuItem(ResStr("Expand All"), Sub() RouteCommand("ExpandAll", e.Field),
                                   ResourceProxy.GetImg("miniExpand", Nothing)))
                        jMenu.Items.Add(New DXMenuItem(ResStr("Collapse All"), Sub() RouteCommand("CollapseAll", e.Field),
                                   ResourceProxy.GetImg("miniCollapse", Nothing)))
                    End If
                End If
            End If
            Dim vm As DXMenuItem = New DXMenuItem(ResStr("Print"), Sub()
                                                                       ' The sender is treated as the pivot grid, so this
                                                                       ' handler must be attached to a PivotGridControl
                                                                       ' event.
                                                                       Dim vCtrl As PivotGridControl = sender
                                                                       ControlExtensions.PrintControl(vCtrl, "")
                                                                   End Sub, ResourceProxy.GetImg("miniPrint", Nothing)) With {.BeginGroup = True}
            jMenu.Items.Add(vm)

            ' A failure while showing the grid's property dialog is reported to the user in a
            ' message box rather than logged.
            jMenu.Items.Add(New DXMenuItem(ResStr("Properties"), Sub()
                                                                     Try
                                                                         PropertiesDialog.ShowPropertiesOf(sender, "Properties")
                                                                     Catch ex As Exception
                                                                         MsgBox.ShowError(ex)
                                                                     End Try

                                                                 End Sub, ResourceProxy.GetImg("Properties", Nothing)) With {.BeginGroup = False})
        End Sub



        ''' <summary>
        ''' Runs the action for a popup command name. The names must match the strings passed in
        ''' Pivot_PopupMenuShowing, and an unknown name does nothing. Errors are shown through
        ''' AlertError on the field's grid.
        ''' </summary>
        Private Sub RouteCommand(cmd As String, pField As PivotGridField)
            Try
                Select Case cmd
                    Case "CellFormat"
                        If Not pField Is Nothing Then PropertiesDialog.ShowPropertiesOf(pField.CellFormat, "Properties")
                        pField = Nothing
                    Case "ValueFormat"
                        PropertiesDialog.ShowPropertiesOf(pField.ValueFormat, "Properties")
                        pField = Nothing
                    Case "FieldProperty"
                        PropertiesDialog.ShowPropertiesOf(pField, "Properties")
                        pField = Nothing
                    Case "ConditionalFormat"
                        If Not pField Is Nothing Then
                            Using vForm As New frmStyleConditions(pField)
                                vForm.ShowDialog()
                            End Using
                        End If
                    Case "ExpandAll"
                        ' Expands every value of this one field across the grid. CollapseAll below
                        ' does the reverse.
                        pField.ExpandAll()
                    Case "CollapseAll"
                        pField.CollapseAll()
                End Select
            Catch ex As Exception
                ControlExtensions.AlertError(pField.PivotGrid, ex)
            End Try
        End Sub

        ''' <summary>
        ''' Maps each row-area and column-area field to its value at the clicked cell, and adds the
        ''' data field mapped to the cell's value. For example, Year in columns and Region in rows
        ''' give {Year: value at the cell's column, Region: value at its row, Amount: cell value}.
        ''' </summary>
        <System.Runtime.CompilerServices.Extension()> _
        Public Function GetPivotDic_VisibleFields(ByVal pCell As PivotCellEventArgs) As Dictionary(Of String, String)
            Dim vDic As New Dictionary(Of String, String)
            ' A null argument gives an empty dictionary rather than an exception.
            If pCell Is Nothing Then Return vDic

            Dim cPivot As PivotGridControl = pCell.DataField.PivotGrid
            Dim vColIx As Integer = pCell.ColumnIndex
            Dim vRowIx As Integer = pCell.RowIndex
            ' Column fields are read at the cell's ColumnIndex and row fields at its RowIndex.
            ' Trailing spaces are trimmed. Filter-area and data-area fields are skipped.
            For Each vf As DevExpress.XtraPivotGrid.PivotGridField In cPivot.Fields
                If vf.IsColumnOrRow Then
                    If vf.IsColumn Then
                        ' The first field with a given FieldName wins. A later field with the same
                        ' name is ignored instead of throwing on Add.
                        If Not vDic.ContainsKey(vf.FieldName) Then _
                            vDic.Add(vf.FieldName, StrUtilities.Nz(cPivot.GetFieldValue(vf, vColIx), String.Empty).TrimEnd())
                    Else
                        If Not vDic.ContainsKey(vf.FieldName) Then _
                            vDic.Add(vf.FieldName, StrUtilities.Nz(cPivot.GetFieldValue(vf, vRowIx), String.Empty).TrimEnd())
                    End If
                End If
            Next

            ' The data field is added last, so if a row or column field shares its name, the
            ' dimension value is kept.
            Dim vDf As PivotGridFieldBase = pCell.DataField
            If Not vDic.ContainsKey(vDf.FieldName) Then _
                vDic.Add(vDf.FieldName, StrUtilities.Nz(pCell.Value, 0))
            Return vDic
        End Function

        ''' <summary>
        ''' Builds a dictionary with an entry for every grid field, including hidden ones. Each
        ''' value is the distinct values found in the drill-down rows behind the cell, joined with
        ''' commas, while the cell's data field gets the cell's own value.
        ''' </summary>
        <System.Runtime.CompilerServices.Extension()> _
        Public Function GetPivotDicFull(ByVal pCell As PivotCellEventArgs) As Dictionary(Of String, String)
            Dim ret As New Dictionary(Of String, String)
            If pCell Is Nothing Then Return ret

            Dim cPivot As PivotGridControl = pCell.DataField.PivotGrid
            ' One list per field, keyed by the field's index in cPivot.Fields. Drill-down column m
            ' is paired with field m purely by position.
            Dim vArr As New Dictionary(Of Integer, List(Of String))

            For n As Integer = 0 To cPivot.Fields.Count - 1
                vArr.Add(n, New List(Of String))
            Next
            ' The drill-down source holds the underlying records that make up this cell's value.
            Dim vDrill As PivotDrillDownDataSource = pCell.CreateDrillDownDataSource
            Dim vC As Integer = vArr.Count
            For n As Integer = 0 To vDrill.RowCount - 1
                For m As Integer = 0 To vC - 1
                    Dim s1 As String = StrUtilities.DNz(vDrill(n)(m), 0)
                    ' Keeps first-seen order without duplicates. For example, Region values East,
                    ' West, East across three records collect to "East,West".
                    If Not vArr(m).Contains(s1) Then vArr(m).Add(s1)
                Next
            Next
            '' now add collected fields in dictionary
            For Each v In vArr
                Dim fName As String = cPivot.Fields(v.Key).FieldName
                Dim ss As String = String.Empty
                ' The data field gets the aggregated cell value rather than the list of raw record
                ' values.
                If fName = pCell.DataField.FieldName Then
                    ss = StrUtilities.Nz(pCell.Value, 0)
                Else
                    ' A field with no collected values maps to an empty string.
                    If v.Value.Count > 0 Then ss = String.Join(",", v.Value.ToArray)
                End If
                ' As in GetPivotDic_VisibleFields, the first field with a given name keeps its
                ' entry.
                If Not ret.ContainsKey(fName) Then ret.Add(fName, ss)

            Next
            ' The finished dictionary is written to the debug log on every call.
            TextLogger.Debug(ret)
            Return ret
        End Function

        ''' <summary>
        ''' Overload for a clicked row or column header value. It works exactly like the cell
        ''' version, but the drill-down covers every record under that header value, and the data
        ''' field gets the hit value.
        ''' </summary>
        <System.Runtime.CompilerServices.Extension()> _
        Public Function GetPivotDicFull(ByVal pValue As PivotFieldValueHitInfo) As Dictionary(Of String, String)
            Dim ret As New Dictionary(Of String, String)
            If pValue Is Nothing Then Return ret

            Dim cPivot As PivotGridControl = pValue.DataField.PivotGrid
            Dim vArr As New Dictionary(Of Integer, List(Of String))

            For n As Integer = 0 To cPivot.Fields.Count - 1
                vArr.Add(n, New List(Of String))
            Next
            Dim vDrill As PivotDrillDownDataSource = pValue.CreateDrillDownDataSource
            Dim vC As Integer = vArr.Count
            For n As Integer = 0 To vDrill.RowCount - 1
                For m As Integer = 0 To vC - 1
                    Dim s1 As String = StrUtilities.DNz(vDrill(n)(m), 0)
                    If Not vArr(m).Contains(s1) Then vArr(m).Add(s1)
                Next
            Next
            '' now add collected fields in dictionary
            For Each v In vArr
                Dim fName As String = cPivot.Fields(v.Key).FieldName
                Dim ss As String = String.Empty
                If fName = pValue.DataField.FieldName Then
                    ss = StrUtilities.Nz(pValue.Value, 0)
                Else
                    If v.Value.Count > 0 Then ss = String.Join(",", v.Value.ToArray)
                End If
                If Not ret.ContainsKey(fName) Then ret.Add(fName, ss)

            Next
            TextLogger.Debug(ret)
            Return ret
        End Function

    End Module
End Namespace
