Imports System.IO
Imports System.Runtime.CompilerServices
Imports DevExpress.XtraTreeList

Namespace Extensions
    ''' <summary>The tree list's counterparts of the grid extensions: captions, layout text, column editors, header menu.</summary>
    Public Module TreeListExtentions

        ''' <summary>Column captions from the vocabulary (ResStr of the field name) unless a customization caption is set.</summary>
        <Extension()>
        Public Sub Translate(tree As TreeList)
            For Each c As Columns.TreeListColumn In tree.Columns
                c.Caption = SatResourceProxy.ResStr(c.FieldName)
            Next
        End Sub

        ''' <summary>The tree's layout as XML text.</summary>
        <Extension()>
        Public Function SaveLayoutToString(tree As TreeList) As String
            Using ms As New MemoryStream
                tree.SaveLayoutToStream(ms)
                Return GZip.Stream2String(ms)
            End Using
        End Function

        <Extension()>
        Public Sub LoadFromString(tree As TreeList, layout As String)
            If String.IsNullOrWhiteSpace(layout) Then Return
            Using ms As New MemoryStream(System.Text.Encoding.UTF8.GetBytes(layout))
                tree.RestoreLayoutFromStream(ms)
            End Using
        End Sub

        ''' <summary>The column editors (check boxes and image combos) as XML text.</summary>
        <Extension()>
        Public Function SaveCustomEditorsToString(tree As TreeList) As String
            Dim root As New XElement("repositories")
            For Each c As Columns.TreeListColumn In tree.Columns
                If TypeOf c.ColumnEdit Is DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit Then
                    root.Add(New XElement("CheckEdit", New XAttribute("Column", c.FieldName)))
                ElseIf TypeOf c.ColumnEdit Is DevExpress.XtraEditors.Repository.RepositoryItemImageComboBox Then
                    Dim ic = CType(c.ColumnEdit, DevExpress.XtraEditors.Repository.RepositoryItemImageComboBox)
                    root.Add(New XElement("ImageComboBox", New XAttribute("Column", c.FieldName),
                        ic.Items.Select(Function(i) New XElement("Item", New XAttribute("Description", If(i.Description, "")), New XAttribute("Value", Convert.ToString(i.Value)), New XAttribute("ImageIndex", i.ImageIndex)))))
                End If
            Next
            Return root.ToString()
        End Function

        <Extension()>
        Public Sub RestoreCustomEditorsFromString(tree As TreeList, text As String)
            If String.IsNullOrWhiteSpace(text) Then Return
            Dim root = XElement.Parse(text)
            For Each x In root.Elements()
                Dim col = tree.Columns.Cast(Of Columns.TreeListColumn)().FirstOrDefault(Function(c) c.FieldName = CStr(x.@Column))
                If col Is Nothing Then Continue For
                If x.Name.LocalName = "CheckEdit" Then
                    col.ColumnEdit = New DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
                ElseIf x.Name.LocalName = "ImageComboBox" Then
                    Dim ic As New DevExpress.XtraEditors.Repository.RepositoryItemImageComboBox With {.SmallImages = velvatixImageList.GetStatusImageList(col.FieldName)}
                    For Each i In x.Elements("Item")
                        ic.Items.Add(New DevExpress.XtraEditors.Controls.ImageComboBoxItem(CStr(i.@Description), CStr(i.@Value), CInt(If(i.@ImageIndex, "-1"))))
                    Next
                    col.ColumnEdit = ic
                End If
            Next
        End Sub

        ''' <summary>The tree's header menu: expand or collapse all, print.</summary>
        Public Sub TreeList_PopupMenuShowing(sender As Object, e As PopupMenuShowingEventArgs)
            Dim tree = TryCast(sender, TreeList)
            If tree Is Nothing OrElse e.Menu Is Nothing Then Return
            e.Menu.Items.Add(New DevExpress.Utils.Menu.DXMenuItem(SatResourceProxy.ResStr("Expand All"), Sub() tree.ExpandAll()))
            e.Menu.Items.Add(New DevExpress.Utils.Menu.DXMenuItem(SatResourceProxy.ResStr("Collapse All"), Sub() tree.CollapseAll()))
        End Sub
    End Module

    ''' <summary>Which nodes of a tree are expanded and which is focused, kept as text (the key values) and restored.</summary>
    Public NotInheritable Class TreeListViewState
        Private Sub New()
        End Sub

        Public Shared Function SaveTreeStateToString(tree As TreeList) As String
            Dim expanded As New List(Of String)
            For Each n In AllNodes(tree.Nodes)
                If n.Expanded Then expanded.Add(Convert.ToString(n.GetValue(tree.KeyFieldName)))
            Next
            Dim focused = If(tree.FocusedNode Is Nothing, "", Convert.ToString(tree.FocusedNode.GetValue(tree.KeyFieldName)))
            Return New XElement("TreeState", New XAttribute("focused", focused), expanded.Select(Function(k) New XElement("n", k))).ToString()
        End Function

        ''' <summary>Expands the saved nodes and focuses the saved one; returns the focused node's key (empty when none).</summary>
        Public Shared Function LoadTreeStateFromString(tree As TreeList, state As String) As String
            If String.IsNullOrWhiteSpace(state) Then Return String.Empty
            Dim x = XElement.Parse(state)
            Dim keys = New HashSet(Of String)(x.Elements("n").Select(Function(e) e.Value))
            For Each n In AllNodes(tree.Nodes)
                n.Expanded = keys.Contains(Convert.ToString(n.GetValue(tree.KeyFieldName)))
            Next
            Dim focused = CStr(x.@focused)
            If Not String.IsNullOrEmpty(focused) Then
                Dim node = tree.FindNodeByKeyID(focused)
                If node IsNot Nothing Then tree.FocusedNode = node
            End If
            Return If(focused, String.Empty)
        End Function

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
        <Extension()>
        Public Function SaveMaskToString(mask As DevExpress.XtraEditors.Mask.MaskProperties) As String
            If mask Is Nothing Then Return String.Empty
            Return New XElement("Mask", New XAttribute("MaskType", mask.MaskType.ToString()), New XAttribute("EditMask", If(mask.EditMask, "")),
                New XAttribute("UseMaskAsDisplayFormat", mask.UseMaskAsDisplayFormat)).ToString()
        End Function

        <Extension()>
        Public Function RestoreMaskFromString(text As String) As DevExpress.XtraEditors.Mask.MaskProperties
            Dim m As New DevExpress.XtraEditors.Mask.MaskProperties
            If String.IsNullOrWhiteSpace(text) Then Return m
            Dim x = XElement.Parse(text)
            [Enum].TryParse(CStr(x.@MaskType), m.MaskType)
            m.EditMask = If(x.@EditMask, "")
            If x.@UseMaskAsDisplayFormat IsNot Nothing Then m.UseMaskAsDisplayFormat = CBool(x.@UseMaskAsDisplayFormat)
            Return m
        End Function
    End Module
End Namespace
