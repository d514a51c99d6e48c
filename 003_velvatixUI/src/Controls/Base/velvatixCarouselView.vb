Imports velvatix.UI.Extensions
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Views.Layout

Namespace Controls

    ''' <summary>
    ''' A carousel of cards over a list (View1 is its LayoutView): only _visibleColumns show; a click runs _selectCommand
    ''' and a double click _doubleClickCommand, each decorated with the card's values, through the part that hosts it.
    ''' </summary>
    Public Class velvatixCarouselView
        Inherits DevExpress.XtraEditors.XtraUserControl

        Public ReadOnly GridControl1 As New GridControl With {.Dock = DockStyle.Fill}
        Public ReadOnly View1 As New LayoutView
        ''' <summary>
        ''' These are matched against column FieldName with case-sensitive List.Contains. An empty
        ''' list leaves every column's visibility as the grid set it.
        ''' </summary>
        Public _visibleColumns As New List(Of String)
        Public _selectCommand As String = String.Empty
        Public _doubleClickCommand As String = String.Empty

        Public Sub New()
            ' The layout view has to be the grid's main view before any data is bound, or the
            ' DataSource setter would touch the wrong view's columns.
            GridControl1.MainView = View1
            View1.OptionsView.ViewMode = LayoutViewMode.Carousel
            View1.OptionsBehavior.Editable = False
            ' Several cards can be selected, but RunCommand only ever uses the focused card.
            View1.OptionsSelection.MultiSelect = True
            Controls.Add(GridControl1)
            ' The lambdas read the command fields at the moment the event fires. Commands set
            ' after construction therefore take effect without adding new handlers.
            AddHandler View1.Click, Sub() RunCommand(_selectCommand)
            AddHandler View1.DoubleClick, Sub() RunCommand(_doubleClickCommand)
        End Sub

        Public Property DataSource As Object
            Get
                Return GridControl1.DataSource
            End Get
            Set(value As Object)
                GridControl1.DataSource = value
                ' Visibility is applied again on every assignment, against the columns View1 has
                ' right after binding.
                If _visibleColumns.Count > 0 Then
                    For Each c In View1.Columns
                        c.Visible = _visibleColumns.Contains(c.FieldName)
                    Next
                End If
            End Set
        End Property

        ''' <summary>
        ''' Nothing happens when the command is empty, no card is focused, or there is no hosting
        ''' UCBase. Otherwise the card's object is turned into a dictionary, the command text is
        ''' decorated with it, and the result is parsed as URL arguments and run by the part.
        ''' </summary>
        Private Sub RunCommand(cmd As String)
            If String.IsNullOrEmpty(cmd) Then Return
            Dim row = View1.GetFocusedRow()
            If row Is Nothing Then Return
            Dim part = Me.GetParent(Of UCBase)()
            If part Is Nothing Then Return
            Dim dic = velvatix.BO.BOFactory.Obj2Dictionary(row)
            part.RunURLCommand(velvatixCmdArgs.NewArgsFromURLLink(cmd.DecorateWithDictionary(dic)))
        End Sub
    End Class

    ''' <summary>
    ''' A gallery of items (dashboards...) grouped by category: UpdateItems fills it (only the given groups when some are
    ''' given), GetSelectedItems gives the checked items' codes, a double click runs _doubleClickCommand for the item.
    ''' Items are read by their Code, Description, Category and Thumbnail/Image members.
    ''' </summary>
    Public Class velvatixGallery
        Inherits DevExpress.XtraEditors.XtraUserControl

        Public ReadOnly GalleryControl1 As New DevExpress.XtraBars.Ribbon.GalleryControl With {.Dock = DockStyle.Fill}
        Public _doubleClickCommand As String = String.Empty
        Public _imgWidth As Integer = 128
        Public _imgHeight As Integer = 96
        ''' <summary>
        ''' Written as the id attribute of the XML that SaveSettings returns.
        ''' </summary>
        Private ReadOnly _id As String
        ''' <summary>
        ''' Kept so ReloadThumbnails can rebuild the groups, for example after RestoreSettings
        ''' changes the image size, without being handed the items again.
        ''' </summary>
        Private _items As New List(Of Object)

        Public Sub New(id As Object)
            _id = Convert.ToString(id)
            Controls.Add(GalleryControl1)
            AddHandler GalleryControl1.Gallery.ItemDoubleClick, AddressOf Gallery_ItemDoubleClick
        End Sub

        ''' <summary>
        ''' Reads the first public property that exists among the given names, using reflection. For
        ''' example, ("Description", "Descriptn") reads Descriptn on a type that only has that one.
        ''' If none exist it returns Nothing, which Convert.ToString turns into "".
        ''' </summary>
        Private Shared Function Member(item As Object, ParamArray names As String()) As Object
            For Each n In names
                Dim p = item.GetType().GetProperty(n)
                If p IsNot Nothing Then Return p.GetValue(item, Nothing)
            Next
            Return Nothing
        End Function

        Public Sub UpdateItems(items As IEnumerable, groups As List(Of String))
            ' The items are copied into a list, so later changes to the caller's sequence do not
            ' affect the gallery.
            _items = items.Cast(Of Object)().ToList()
            ReloadThumbnails(groups)
        End Sub

        ''' <summary>Shows the items again, grouped by category; with groups given, only those groups are visible.</summary>
        Public Sub ReloadThumbnails(groups As List(Of String))
            Dim g = GalleryControl1.Gallery
            ' The size comes from the fields on every reload, so restored ImageWidth and
            ' ImageHeight only show after the next ReloadThumbnails.
            g.ImageSize = New Size(_imgWidth, _imgHeight)
            g.Groups.Clear()
            ' Items that have neither Category nor GroupName fall into one group whose caption is
            ' "".
            For Each grp In _items.GroupBy(Function(i) Convert.ToString(Member(i, "Category", "GroupName")))
                ' A group is visible when groups is Nothing, when groups holds only empty strings,
                ' or when it contains the key; the key comparison is case-sensitive. For example,
                ' {""} shows every group, while {"Sales"} shows only Sales.
                Dim gg As New DevExpress.XtraBars.Ribbon.GalleryItemGroup With {.Caption = grp.Key,
                    .Visible = groups Is Nothing OrElse groups.Where(Function(s) s <> "").Count() = 0 OrElse groups.Contains(grp.Key)}
                For Each it In grp
                    ' The caption carries the Code that GetSelectedItems returns, and the Tag
                    ' keeps the whole item for the double-click command.
                    gg.Items.Add(New DevExpress.XtraBars.Ribbon.GalleryItem With {.Caption = Convert.ToString(Member(it, "Code")), .Description = Convert.ToString(Member(it, "Description", "Descriptn")),
                        .Image = TryCast(Member(it, "Thumbnail", "Image"), Image), .Tag = it})
                Next
                g.Groups.Add(gg)
            Next
            GalleryControl1.RebuildItems()
        End Sub

        Public Function GetSelectedItems() As List(Of String)
            ' Returns the captions, which are the item codes, of the checked items only. An empty
            ' list means nothing is checked.
            Return GalleryControl1.Gallery.GetCheckedItems().Select(Function(i) i.Caption).ToList()
        End Function

        Public Function SaveSettings() As XElement
            Dim g = GalleryControl1.Gallery
            Return New XElement("gallery", New XAttribute("id", _id), New XElement("ImageWidth", _imgWidth), New XElement("ImageHeight", _imgHeight),
                New XElement("ShowItemText", g.ShowItemText), New XElement("ShowGroupCaption", g.ShowGroupCaption))
        End Function

        Public Sub RestoreSettings(x As XElement)
            If x Is Nothing Then Return
            Dim g = GalleryControl1.Gallery
            ' A missing or non-numeric element keeps the current value. The boolean elements are
            ' read with CBool, which accepts the "true" and "false" text that SaveSettings writes.
            If IsNumeric(x.Element("ImageWidth")?.Value) Then _imgWidth = CInt(x.Element("ImageWidth").Value)
            If IsNumeric(x.Element("ImageHeight")?.Value) Then _imgHeight = CInt(x.Element("ImageHeight").Value)
            If x.Element("ShowItemText") IsNot Nothing Then g.ShowItemText = CBool(x.Element("ShowItemText").Value)
            If x.Element("ShowGroupCaption") IsNot Nothing Then g.ShowGroupCaption = CBool(x.Element("ShowGroupCaption").Value)
        End Sub

        Private Sub Gallery_ItemDoubleClick(sender As Object, e As DevExpress.XtraBars.Ribbon.GalleryItemClickEventArgs)
            ' A double click does nothing without a command or on an item whose Tag is empty.
            ' Otherwise it follows the same decorate-and-run path as the carousel.
            If String.IsNullOrEmpty(_doubleClickCommand) OrElse e.Item?.Tag Is Nothing Then Return
            Dim part = Me.GetParent(Of UCBase)()
            If part Is Nothing Then Return
            Dim dic = velvatix.BO.BOFactory.Obj2Dictionary(e.Item.Tag)
            part.RunURLCommand(velvatixCmdArgs.NewArgsFromURLLink(_doubleClickCommand.DecorateWithDictionary(dic)))
        End Sub
    End Class

End Namespace
