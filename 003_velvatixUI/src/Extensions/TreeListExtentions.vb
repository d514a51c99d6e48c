Imports System.IO
Imports System.Runtime.CompilerServices
Imports DevExpress.Utils.Menu
Imports DevExpress.XtraTreeList
Imports DevExpress.XtraTreeList.Columns
Imports DevExpress.XtraEditors.Repository
Imports velvatix.Helper

Namespace Extensions
    ''' <summary>
    ''' This module holds the tree list helpers: layout and custom editors kept as strings (for the
    ''' repositories) and the context menu shared by every tree list.
    ''' </summary>
    Public Module TreeListExtentions

#Region "   Layout Methods & Function   "
        ''' <summary>Column captions from the vocabulary (ResStr of the field name) unless a customization caption is set.</summary>
        <Extension()>
        Public Sub Translate(tree As TreeList)
            ' Each column's caption is set to the ResStr lookup of its FieldName, whatever caption
            ' it had before.
            For Each c As Columns.TreeListColumn In tree.Columns
                c.Caption = SatResourceProxy.ResStr(c.FieldName)
            Next
        End Sub

        ''' <summary>The tree's layout (columns, widths, order, view options) as an XML string.</summary>
        <Extension()>
        Public Function SaveLayoutToString(pTree As TreeList) As String
            ' The flags are set on the tree itself and stay set after the call; they make the
            ' saved layout include appearance and all option groups.
            pTree.OptionsLayout.StoreAppearance = True
            pTree.OptionsLayout.StoreAllOptions = True
            Using ms As New MemoryStream()
                pTree.SaveLayoutToStream(ms)
                ' The string from GZip.Stream2String is what LoadFromString later turns back into
                ' a stream by taking its UTF-8 bytes.
                Return GZip.Stream2String(ms)
            End Using
        End Function

        ''' <summary>Applies a layout written by SaveLayoutToString. A blank string leaves the current layout unchanged.</summary>
        <Extension()>
        Public Sub LoadFromString(pTree As TreeList, pLayoutString As String)
            If String.IsNullOrWhiteSpace(pLayoutString) Then Exit Sub
            ' RestoreLayoutFromStream needs a stream, so the string's UTF-8 bytes are wrapped in a
            ' MemoryStream.
            Using ms As New MemoryStream(Text.Encoding.UTF8.GetBytes(pLayoutString))
                pTree.RestoreLayoutFromStream(ms)
            End Using
        End Sub

        ''' <summary>
        ''' Each supported column editor becomes one element keyed by the column's field name, with the
        ''' element names of GridExtentions.SaveCustomEditorsToString. Columns without an editor are not written.
        ''' </summary>
        <Extension()>
        Public Function SaveCustomEditorsToString(pTree As TreeList) As String
            ' The element name says which editor kind the column has, and the Column attribute
            ' holds its FieldName. RestoreCustomEditorsFromString keys on exactly these names.
            Dim repositories As XElement = <repositories></repositories>
            For Each col As TreeListColumn In pTree.Columns
                ' The type tests run in order, so each column yields at most one element. Editors
                ' of other kinds are not written and are not restored.
                If TypeOf col.ColumnEdit Is RepositoryItemCheckEdit Then
                    repositories.Add(<CheckEdit Column=<%= col.FieldName %> CheckStyle=<%= CInt(CType(col.ColumnEdit, RepositoryItemCheckEdit).CheckStyle) %>/>)
                ElseIf TypeOf col.ColumnEdit Is RepositoryItemImageComboBox Then
                    Dim imageComboRoot As XElement = <ImageComboBox Column=<%= col.FieldName %>></ImageComboBox>
                    For Each ImageItem As DevExpress.XtraEditors.Controls.ImageComboBoxItem In CType(col.ColumnEdit, RepositoryItemImageComboBox).Items
                        ' Each combo item keeps its image index, value as text and description.
                        ' The image list itself is not stored: restore takes it from
                        ' velvatixImageList.GetStatusImageList for the column's field name.
                        imageComboRoot.Add(<item ImageIndex=<%= ImageItem.ImageIndex %> Value=<%= Nz(CStr(ImageItem.Value), String.Empty) %> Description=<%= ImageItem.Description %>/>)
                    Next
                    repositories.Add(imageComboRoot)
                ElseIf TypeOf col.ColumnEdit Is RepositoryItemProgressBar Then
                    ' Progress bar and memo elements carry only the column. Their settings are
                    ' fixed in code when restored.
                    repositories.Add(<ProressBar Column=<%= col.FieldName %>></ProressBar>)
                ElseIf TypeOf col.ColumnEdit Is RepositoryItemMemoEdit Then
                    repositories.Add(<MemoEdit Column=<%= col.FieldName %>></MemoEdit>)
                End If
            Next
            Return repositories.ToString
        End Function

        ''' <summary>
        ''' Gives back the editors written by SaveCustomEditorsToString. Elements for field names not in the
        ''' tree are ignored; a column that already has an editor keeps it. A parse error is logged.
        ''' </summary>
        <Extension()>
        Public Sub RestoreCustomEditorsFromString(pTree As TreeList, pLayoutString As String)
            If String.IsNullOrWhiteSpace(pLayoutString) Then Exit Sub
            Try
                ' Every child of the root is handled whatever its name. The element name then
                ' picks the editor, and an unknown name leaves the column with no editor.
                For Each xEditor As XElement In XElement.Parse(pLayoutString).Elements
                    Dim col As TreeListColumn = pTree.Columns.ColumnByFieldName(xEditor.@Column)
                    ' Skipping columns that already have an editor means editors set before the
                    ' restore win over saved ones. Field names that are not in the tree give
                    ' Nothing and are skipped.
                    If col Is Nothing OrElse col.ColumnEdit IsNot Nothing Then Continue For
                    Select Case xEditor.Name.LocalName
                        Case "CheckEdit"
                            col.ColumnEdit = New RepositoryItemCheckEdit With {.CheckStyle = CInt(Nz(xEditor.@CheckStyle, "0"))}
                        Case "ImageComboBox"
                            Dim riImageCombo As New RepositoryItemImageComboBox With {.SmallImages = velvatixImageList.GetStatusImageList(col.FieldName)}
                            ' The descendant axis (...) collects every "item" element under the
                            ' ImageComboBox element; a missing ImageIndex becomes -1.
                            For Each ComboItem As XElement In xEditor...<item>
                                riImageCombo.Items.Add(New DevExpress.XtraEditors.Controls.ImageComboBoxItem(ComboItem.@Description, ComboItem.@Value, CInt(Nz(ComboItem.@ImageIndex, "-1"))))
                            Next
                            col.ColumnEdit = riImageCombo
                        Case "ProressBar"
                            ' These are the same settings as the ProgressColumn menu entry, so
                            ' progress bars made from the menu and restored ones look alike.
                            col.ColumnEdit = New RepositoryItemProgressBar With {.ShowTitle = True, .PercentView = True}
                        Case "MemoEdit"
                            col.ColumnEdit = New RepositoryItemMemoEdit
                    End Select
                    ' Registering the editor in RepositoryItems puts it under the tree. When no
                    ' case matched, ColumnEdit is still Nothing and nothing is added.
                    If col.ColumnEdit IsNot Nothing Then pTree.RepositoryItems.Add(col.ColumnEdit)
                Next
            Catch ex As Exception
                ' Any exception, including malformed XML, is logged and stops the loop. Editors
                ' set from earlier elements stay in place.
                TextLogger.Log(ex)
            End Try
        End Sub
#End Region

#Region "Menu"
        ''' <summary>
        ''' Fills the tree's context menu. A column header offers best fit, hiding the column and the
        ''' custom editors its data type allows (kept by SaveCustomEditorsToString); elsewhere the menu
        ''' offers expanding, collapsing and, with check boxes shown, checking all nodes.
        ''' </summary>
        Public Sub TreeList_PopupMenuShowing(sender As Object, e As PopupMenuShowingEventArgs)
            ' Both casts use TryCast. A sender that is not a TreeList, or a menu that is not a
            ' DXPopupMenu, ends the handler without adding anything.
            Dim pTree As TreeList = TryCast(sender, TreeList)
            Dim pMenu As DXPopupMenu = TryCast(CObj(e.Menu), DXPopupMenu)
            If pTree Is Nothing OrElse pMenu Is Nothing Then Exit Sub

            ' The null-conditional gives Nothing when there is no hit info, which sends the
            ' handler to the tree menu below.
            Dim col As TreeListColumn = e.HitInfo?.Column
            ' Only a hit on a column header with a column builds the column menu. Rows, empty
            ' space or missing hit info get the tree-wide menu.
            If e.HitInfo IsNot Nothing AndAlso e.HitInfo.HitInfoType = HitInfoType.Column AndAlso col IsNot Nothing Then
                pMenu.Items.Add(CreateCustomMenuItem("BestFit", pTree, col))
                pMenu.Items.Add(CreateCustomMenuItem("HideColumn", pTree, col))
                Dim colType As Type = ColumnType(pTree, col)
                ' The submenu caption is the ResStr text for "Format", a colon and the field name.
                ' BeginGroup draws a separator above it.
                Dim subMenuFormat As New DXSubMenuItem(String.Format("{0}:{1}", SatResourceProxy.ResStr("Format"), col.FieldName)) With {.BeginGroup = True}
                ' A column that already has an editor is only offered its removal. Editor choices
                ' appear only when there is no editor and the data type is known.
                If col.ColumnEdit IsNot Nothing Then
                    subMenuFormat.Items.Add(CreateCustomMenuItem("RemoveEditor", pTree, col))
                ElseIf colType IsNot Nothing Then
                    ' The three tests are separate Ifs on the type's name, so a type that matches
                    ' more than one pattern gets more than one entry.
                    If colType.ToString.MatchesRegExp("Boolean", True) Then subMenuFormat.Items.Add(CreateCustomMenuItem("CheckEdit", pTree, col))
                    If colType.ToString.MatchesRegExp("Double|Decimal|Numeric|Float|Integer|Int32", True) Then subMenuFormat.Items.Add(CreateCustomMenuItem("ProgressColumn", pTree, col))
                    If colType.ToString.MatchesRegExp("String", True) Then subMenuFormat.Items.Add(CreateCustomMenuItem("MemoEdit", pTree, col))
                End If
                ' An empty submenu is left out. A DateTime column without an editor, for example,
                ' gets only best fit and hide.
                If subMenuFormat.Items.Count > 0 Then pMenu.Items.Add(subMenuFormat)
            Else
                pMenu.Items.Add(CreateCustomMenuItem("ExpandAll", pTree, Nothing))
                pMenu.Items.Add(CreateCustomMenuItem("CollapseAll", pTree, Nothing))
                ' Check and uncheck entries appear only when the tree shows check boxes, since
                ' otherwise they would have no visible effect.
                If pTree.OptionsView.ShowCheckBoxes Then
                    Dim miCheckAll = CreateCustomMenuItem("CheckAll", pTree, Nothing)
                    miCheckAll.BeginGroup = True
                    pMenu.Items.Add(miCheckAll)
                    pMenu.Items.Add(CreateCustomMenuItem("UncheckAll", pTree, Nothing))
                End If
                Dim miBestFit = CreateCustomMenuItem("BestFit", pTree, Nothing)
                miBestFit.BeginGroup = True
                pMenu.Items.Add(miBestFit)
            End If
        End Sub

        ''' <summary>The type of the bound field shown by the column, or Nothing when the data source does not tell.</summary>
        Private Function ColumnType(pTree As TreeList, col As TreeListColumn) As Type
            ' Without a data source there is no type, so the column menu offers no editors.
            If pTree.DataSource Is Nothing Then Return Nothing
            ' GetListItemProperties gives the property descriptors of the source's items. Find
            ' with True ignores case, so the FieldName matches a property of any casing.
            Dim prop = ListBindingHelper.GetListItemProperties(pTree.DataSource).Find(col.FieldName, True)
            Return prop?.PropertyType
        End Function

        ''' <summary>The Tag carries the untranslated Name that the click handler switches on; the caption alone is translated.</summary>
        Private Function CreateCustomMenuItem(Name As String, pTree As TreeList, column As TreeListColumn) As DXMenuItem
            ' Assigning to the function name sets its result. The tuple carries the action name,
            ' tree and column, so the one shared handler needs no other state.
            CreateCustomMenuItem = New DXMenuItem(SatResourceProxy.ResStr(Name)) With {.Tag = New Tuple(Of String, TreeList, TreeListColumn)(Name, pTree, column)}
            AddHandler CreateCustomMenuItem.Click, AddressOf OnCustomMenu_Clicked
        End Function

        Private Sub OnCustomMenu_Clicked(ByVal sender As Object, ByVal e As EventArgs)
            Try
                ' A menu item whose Tag is not this tuple type is ignored.
                Dim miInfo = TryCast(CType(sender, DXMenuItem).Tag, Tuple(Of String, TreeList, TreeListColumn))
                If miInfo Is Nothing Then Exit Sub
                Dim pTree As TreeList = miInfo.Item2, col As TreeListColumn = miInfo.Item3
                Select Case miInfo.Item1
                    Case "ExpandAll" : pTree.ExpandAll()
                    Case "CollapseAll" : pTree.CollapseAll()
                    Case "CheckAll" : pTree.NodesIterator.DoOperation(Sub(n) n.Checked = True)
                    Case "UncheckAll" : pTree.NodesIterator.DoOperation(Sub(n) n.Checked = False)
                    Case "BestFit"
                        ' A Nothing column comes from the tree-wide menu and fits every column;
                        ' the column menu fits only its own column.
                        If col Is Nothing Then pTree.BestFitColumns() Else col.BestFit()
                    ' The column actions are only built by the column menu, where col is always
                    ' set.
                    Case "HideColumn" : col.Visible = False
                    Case "RemoveEditor" : col.ColumnEdit = Nothing
                    Case "CheckEdit" : col.ColumnEdit = New RepositoryItemCheckEdit
                    Case "ProgressColumn" : col.ColumnEdit = New RepositoryItemProgressBar With {.ShowTitle = True, .PercentView = True}
                    Case "MemoEdit" : col.ColumnEdit = New RepositoryItemMemoEdit
                End Select
                ' Each new editor is registered once in the tree's RepositoryItems. After
                ' RemoveEditor the column's editor is Nothing, so nothing is added.
                If col?.ColumnEdit IsNot Nothing AndAlso Not pTree.RepositoryItems.Contains(col.ColumnEdit) Then pTree.RepositoryItems.Add(col.ColumnEdit)
                pTree.Refresh()
            Catch ex As Exception
                ' Errors are logged rather than raised, so a failing action never escapes the
                ' click event.
                TextLogger.Log(ex)
            End Try
        End Sub
#End Region

    End Module

    ''' <summary>Which nodes of a tree are expanded and which is focused, kept as text (the key values) and restored.</summary>
    Public NotInheritable Class TreeListViewState
        ''' <summary>
        ''' The private constructor leaves only the shared members usable.
        ''' </summary>
        Private Sub New()
        End Sub

        ''' <summary>
        ''' Both the expanded nodes and the focused node are stored by their KeyFieldName value
        ''' converted to text, so node objects need not survive a reload.
        ''' </summary>
        Public Shared Function SaveTreeStateToString(tree As TreeList) As String
            Dim expanded As New List(Of String)
            ' AllNodes walks the whole tree, so expanded nodes under collapsed parents are
            ' recorded too.
            For Each n In AllNodes(tree.Nodes)
                If n.Expanded Then expanded.Add(Convert.ToString(n.GetValue(tree.KeyFieldName)))
            Next
            Dim focused = If(tree.FocusedNode Is Nothing, "", Convert.ToString(tree.FocusedNode.GetValue(tree.KeyFieldName)))
            ' A tree with node 7 focused and nodes 1 and 3 expanded gives <TreeState
            ' focused="7"><n>1</n><n>3</n></TreeState>.
            Return New XElement("TreeState", New XAttribute("focused", focused), expanded.Select(Function(k) New XElement("n", k))).ToString()
        End Function

        ''' <summary>Expands the saved nodes and focuses the saved one; returns the focused node's key (empty when none).</summary>
        Public Shared Function LoadTreeStateFromString(tree As TreeList, state As String) As String
            If String.IsNullOrWhiteSpace(state) Then Return String.Empty
            Dim x = XElement.Parse(state)
            ' A HashSet gives constant-time lookups for the per-node check below.
            Dim keys = New HashSet(Of String)(x.Elements("n").Select(Function(e) e.Value))
            For Each n In AllNodes(tree.Nodes)
                ' Every node is set, and nodes not listed are collapsed, so after loading the
                ' expansion matches the saved state exactly instead of adding to the current one.
                n.Expanded = keys.Contains(Convert.ToString(n.GetValue(tree.KeyFieldName)))
            Next
            Dim focused = CStr(x.@focused)
            If Not String.IsNullOrEmpty(focused) Then
                ' FindNodeByKeyID gets the key as text. A key that is not in the tree leaves focus
                ' unchanged, but the key is still returned.
                Dim node = tree.FindNodeByKeyID(focused)
                If node IsNot Nothing Then tree.FocusedNode = node
            End If
            Return If(focused, String.Empty)
        End Function

        ''' <summary>
        ''' A recursive iterator that yields each node before its children, covering every level.
        ''' </summary>
        Private Shared Iterator Function AllNodes(nodes As DevExpress.XtraTreeList.Nodes.TreeListNodes) As IEnumerable(Of DevExpress.XtraTreeList.Nodes.TreeListNode)
            For Each n As DevExpress.XtraTreeList.Nodes.TreeListNode In nodes
                Yield n
                For Each c In AllNodes(n.Nodes)
                    Yield c
                Next
            Next
        End Function
    End Class

    ''' <summary>Edit masks kept as text.</summary>
    Public Module MaskExtension
        ''' <summary>
        ''' A Nothing mask gives an empty string, which RestoreMaskFromString turns into default
        ''' properties.
        ''' </summary>
        <Extension()>
        Public Function SaveMaskToString(mask As DevExpress.XtraEditors.Mask.MaskProperties) As String
            If mask Is Nothing Then Return String.Empty
            Return New XElement("Mask", New XAttribute("MaskType", mask.MaskType.ToString()), New XAttribute("EditMask", If(mask.EditMask, "")),
                New XAttribute("UseMaskAsDisplayFormat", mask.UseMaskAsDisplayFormat)).ToString()
        End Function

        <Extension()>
        Public Function RestoreMaskFromString(text As String) As DevExpress.XtraEditors.Mask.MaskProperties
            ' Blank text returns these default properties.
            Dim m As New DevExpress.XtraEditors.Mask.MaskProperties
            If String.IsNullOrWhiteSpace(text) Then Return m
            Dim x = XElement.Parse(text)
            ' A MaskType that does not parse keeps the default type.
            [Enum].TryParse(CStr(x.@MaskType), m.MaskType)
            m.EditMask = If(x.@EditMask, "")
            ' The attribute is written from a Boolean as "true" or "false", which CBool reads
            ' back. A missing attribute keeps the default.
            If x.@UseMaskAsDisplayFormat IsNot Nothing Then m.UseMaskAsDisplayFormat = CBool(x.@UseMaskAsDisplayFormat)
            Return m
        End Function
    End Module
End Namespace
