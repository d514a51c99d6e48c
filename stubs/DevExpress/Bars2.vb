' Stand-in for DevExpress.XtraBars BarManager/Bar/BarDockControl (a bar shows its links as tool-strip buttons on the
' manager's form) and DevExpress.XtraBars.Ribbon galleries (GalleryControl: items in groups shown as image buttons).
Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms
Imports DevExpress.Utils

Namespace DevExpress.XtraBars
    Public Enum BarDockStyle
        None = 0
        Left = 1
        Top = 2
        Right = 3
        Bottom = 4
    End Enum

    Partial Public Class LinkPersistInfo
        Public Sub New(item As BarItem)
            Me.Item = item
        End Sub
        Public Sub New(item As BarItem, beginGroup As Boolean)
            Me.Item = item
            Me.BeginGroup = beginGroup
        End Sub
        Public ReadOnly Property Item As BarItem
        Public Property BeginGroup As Boolean
    End Class

    Partial Public Class LinksInfo
        Inherits List(Of LinkPersistInfo)
        Public Overloads Sub AddRange(items As LinkPersistInfo())
            MyBase.AddRange(items)
        End Sub
    End Class

    ''' <summary>A tool bar: its links show as buttons in a ToolStrip docked on the manager's form.</summary>
    Partial Public Class Bar
        Inherits Component
        Friend ReadOnly Strip As New ToolStrip With {.GripStyle = ToolStripGripStyle.Hidden}
        Public Property BarName As String
        Public Property Text As String
        Public Property DockCol As Integer
        Public Property DockRow As Integer
        Public Property DockStyle As BarDockStyle = BarDockStyle.Top
        Public Property Visible As Boolean = True
        Public Property Manager As BarManager
        Public ReadOnly Property LinksPersistInfo As New LinksInfo
        Public ReadOnly Property ItemLinks As New BarItemLinkCollection

        ''' <summary>Adds a button for the item and raises its ItemClick when pressed.</summary>
        Public Function AddItem(item As BarItem) As BarItemLink
            Dim link = ItemLinks.Add(item)
            Strip.Items.Add(BarItemViews.CreateView(link, Sub(l) l.Item.RaiseItemClick(New ItemClickEventArgs(l.Item, l))))
            Return link
        End Function

        Friend Sub ShowPersistedLinks()
            For Each p In LinksPersistInfo
                If Not ItemLinks.Any(Function(l) l.Item Is p.Item) Then AddItem(p.Item)
            Next
        End Sub
    End Class

    Partial Public Class Bars
        Inherits List(Of Bar)
        Public Overloads Sub AddRange(bars As Bar())
            MyBase.AddRange(bars)
        End Sub
    End Class

    Partial Public Class BarDockControl
        Inherits Control
        Public Property Manager As BarManager
    End Class

    Partial Public Class BarDockControls
        Inherits List(Of BarDockControl)
    End Class

    ''' <summary>Puts its bars on Form as tool strips.</summary>
    Partial Public Class BarManager
        Inherits Component
        Implements ISupportInitialize
        Private _form As Control

        Public Sub New()
        End Sub
        Public Sub New(container As IContainer)
            container?.Add(Me)
        End Sub

        Public ReadOnly Property Bars As New Bars
        Public ReadOnly Property Items As New BarItems
        Public ReadOnly Property DockControls As New BarDockControls
        Public Property MaxItemId As Integer
        Public Property StatusBar As Bar
        Public Property Images As Object
        Public Property LargeImages As Object
        Public Event ItemClick As ItemClickEventHandler

        Public Property Form As Control
            Get
                Return _form
            End Get
            Set(value As Control)
                _form = value
            End Set
        End Property

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            ' Bars reach the form only here, and only if Form was already set when EndInit runs;
            ' setting Form afterwards or calling AddItem later shows nothing new in this stub,
            ' unlike DevExpress, where assigning Form at run time is enough for the bars to
            ' appear.
            If _form Is Nothing Then Return
            For Each b In Bars
                b.Manager = Me
                b.ShowPersistedLinks()
                b.Strip.Visible = b.Visible
                b.Strip.Dock = If(b.DockStyle = BarDockStyle.Bottom, DockStyle.Bottom, If(b.DockStyle = BarDockStyle.Left, DockStyle.Left, If(b.DockStyle = BarDockStyle.Right, DockStyle.Right, DockStyle.Top)))
                If Not _form.Controls.Contains(b.Strip) Then _form.Controls.Add(b.Strip)
            Next
            For Each i In Items
                AddHandler i.ItemClick, Sub(s, e) RaiseEvent ItemClick(Me, e)
            Next
        End Sub
    End Class
End Namespace

Namespace DevExpress.XtraBars.Helpers
    Partial Public Class SkinHelper
        ''' <summary>Fills a gallery with one item per known skin; clicking an item sets the default skin.</summary>
        Public Shared Sub InitSkinGallery(gallery As Ribbon.GalleryControl, useDefaultCustomSkins As Boolean, useSkinGroups As Boolean)
            ' This stub ignores useDefaultCustomSkins and useSkinGroups and puts every skin in one
            ' group captioned Skins, unlike DevExpress, which sorts the skins into separate groups
            ' when useSkinGroups is true.
            Dim g As New Ribbon.GalleryItemGroup With {.Caption = "Skins"}
            For Each s In Skins.SkinManager.Default.Skins
                g.Items.Add(New Ribbon.GalleryItem With {.Caption = s.SkinName, .Tag = s.SkinName})
            Next
            gallery.Gallery.Groups.Add(g)
            AddHandler gallery.Gallery.ItemClick, Sub(sender, e) LookAndFeel.UserLookAndFeel.Default.SetSkinStyle(CStr(e.Item.Tag))
        End Sub
    End Class
End Namespace

Namespace DevExpress.XtraBars.Ribbon.Gallery
    Public Enum ShowScrollBar
        Auto = 0
        Show = 1
        Hide = 2
    End Enum

    Public Enum ItemCheckMode
        None = 0
        SingleCheck = 1
        Multiple = 2
        SingleRadio = 3
    End Enum

    ''' <summary>The items of a gallery in groups, with its view options (the gallery control's Gallery is one).</summary>
    Partial Public Class BaseGallery
        Public ReadOnly Property Groups As New GalleryItemGroupCollection
    End Class
End Namespace

Namespace DevExpress.XtraBars.Ribbon

    Partial Public Class GalleryStateAppearances
        Public ReadOnly Property Normal As New AppearanceObject
        Public ReadOnly Property Hovered As New AppearanceObject
        Public ReadOnly Property Pressed As New AppearanceObject
        Public ReadOnly Property Disabled As New AppearanceObject
    End Class

    Partial Public Class GalleryAppearances
        Public ReadOnly Property ItemCaptionAppearance As New GalleryStateAppearances
        Public ReadOnly Property ItemDescriptionAppearance As New GalleryStateAppearances
    End Class

    Partial Public Class GalleryItem
        Public Sub New()
        End Sub
        Public Sub New(image As Image, caption As String, description As String)
            Me.Image = image : Me.Caption = caption : Me.Description = description
        End Sub
        Public Property Caption As String
        Public Property Description As String
        Public Property Image As Image
        Public Property HoverImage As Image
        Public Property Tag As Object
        Public Property Value As Object
        Public Property Checked As Boolean
        Public Property Visible As Boolean = True
        Public Property Enabled As Boolean = True
        Public Property SuperTip As SuperToolTip
        Public Property GalleryGroup As GalleryItemGroup
    End Class

    Partial Public Class GalleryItemCollection
        Inherits System.Collections.ObjectModel.Collection(Of GalleryItem)
        Private ReadOnly _group As GalleryItemGroup
        Public Sub New(group As GalleryItemGroup)
            _group = group
        End Sub
        Protected Overrides Sub InsertItem(index As Integer, item As GalleryItem)
            item.GalleryGroup = _group
            MyBase.InsertItem(index, item)
        End Sub
        Public Sub AddRange(items As GalleryItem())
            For Each i In items
                Add(i)
            Next
        End Sub
    End Class

    Partial Public Class GalleryItemGroup
        Public Sub New()
            Items = New GalleryItemCollection(Me)
        End Sub
        Public Property Caption As String
        Public Property Tag As Object
        Public Property Visible As Boolean = True
        Public ReadOnly Property Items As GalleryItemCollection
    End Class

    Partial Public Class GalleryItemGroupCollection
        Inherits System.Collections.ObjectModel.Collection(Of GalleryItemGroup)
        Public Sub AddRange(groups As GalleryItemGroup())
            For Each g In groups
                Add(g)
            Next
        End Sub
    End Class

    Partial Public Class GalleryItemClickEventArgs
        Inherits EventArgs
        Public Sub New(gallery As Object, item As GalleryItem)
            Me.Gallery = gallery : Me.Item = item
        End Sub
        Public ReadOnly Property Gallery As Object
        Public ReadOnly Property Item As GalleryItem
    End Class

    Public Delegate Sub GalleryItemClickEventHandler(sender As Object, e As GalleryItemClickEventArgs)

    ''' <summary>The items of a gallery in groups, with the gallery's view options and click events.</summary>
    Partial Public Class GalleryControlGallery
        Inherits Gallery.BaseGallery
        Friend Owner As GalleryControl
        Public ReadOnly Property Appearance As New GalleryAppearances
        Public Property ShowGroupCaption As Boolean = True
        Public Property ShowItemText As Boolean
        Public Property UseMaxImageSize As Boolean
        Public Property ShowScrollBar As Gallery.ShowScrollBar
        Public Property ImageSize As Size = New Size(64, 64)
        Public Property AllowFilter As Boolean = True
        Public Property AllowMarqueeSelection As Boolean
        Public Property CheckSelectedItemViaKeyboard As Boolean
        Public Property ContentHorzAlignment As HorzAlignment
        Public Property ItemCheckMode As Gallery.ItemCheckMode
        Public Property ItemImageLayout As Utils.Drawing.ImageLayoutMode
        Public Property ItemImageLocation As Locations
        Public Property Orientation As Orientation
        Public Property ColumnCount As Integer
        Public Event ItemClick As GalleryItemClickEventHandler
        Public Event ItemDoubleClick As GalleryItemClickEventHandler
        Public Event ItemCheckedChanged As GalleryItemClickEventHandler

        Public ReadOnly Property BaseGallery As GalleryControlGallery
            Get
                Return Me
            End Get
        End Property

        Public Function GetCheckedItems() As List(Of GalleryItem)
            Return Groups.SelectMany(Function(g) g.Items).Where(Function(i) i.Checked).ToList()
        End Function

        Public Function GetAllItems() As List(Of GalleryItem)
            Return Groups.SelectMany(Function(g) g.Items).ToList()
        End Function

        Public Sub ClearCheckedItems()
            For Each i In GetAllItems()
                i.Checked = False
            Next
        End Sub

        Public Sub BeginUpdate()
        End Sub
        Public Sub EndUpdate()
            Owner?.RebuildItems()
        End Sub

        Friend Sub Click(item As GalleryItem)
            If ItemCheckMode <> Gallery.ItemCheckMode.None Then
                If ItemCheckMode <> Gallery.ItemCheckMode.Multiple Then ClearCheckedItems()
                item.Checked = Not item.Checked OrElse ItemCheckMode <> Gallery.ItemCheckMode.Multiple
                RaiseEvent ItemCheckedChanged(Me, New GalleryItemClickEventArgs(Me, item))
            End If
            RaiseEvent ItemClick(Me, New GalleryItemClickEventArgs(Me, item))
        End Sub

        Friend Sub DoubleClick(item As GalleryItem)
            RaiseEvent ItemDoubleClick(Me, New GalleryItemClickEventArgs(Me, item))
        End Sub
    End Class

    ''' <summary>The gallery of a ribbon gallery item (its items drop down from the item's button).</summary>
    Partial Public Class InRibbonGallery
        Inherits GalleryControlGallery
        Public Property DrawImageBackground As Boolean = True
        Public Property ItemImagePadding As Skins.SkinPaddingEdges
        Public Property ItemTextPadding As Skins.SkinPaddingEdges
    End Class

    ''' <summary>Shows a gallery's items as image buttons (with caption) grouped under group captions.</summary>
    Partial Public Class GalleryControl
        Inherits Control
        Implements ISupportInitialize
        Private ReadOnly _panel As New FlowLayoutPanel With {.Dock = DockStyle.Fill, .AutoScroll = True}
        Public Sub New()
            Gallery.Owner = Me
            Controls.Add(_panel)
        End Sub
        Public ReadOnly Property Gallery As New GalleryControlGallery
        Public Property BorderStyle As XtraEditors.Controls.BorderStyles
        Public Property DesignGalleryGroupIndex As Integer
        Public Property DesignGalleryItemIndex As Integer

        Public Sub RebuildItems()
            _panel.Controls.Clear()
            For Each g In Gallery.Groups.Where(Function(x) x.Visible)
                If Gallery.ShowGroupCaption Then _panel.Controls.Add(New Label With {.Text = g.Caption, .AutoSize = False, .Width = Math.Max(100, _panel.Width - 25), .Font = New Font(Font, FontStyle.Bold)})
                For Each it In g.Items.Where(Function(x) x.Visible)
                    Dim item = it
                    Dim b As New CheckBox With {.Appearance = Appearance.Button, .Checked = item.Checked, .Image = item.Image, .Text = If(Gallery.ShowItemText, item.Caption, ""),
                        .TextImageRelation = TextImageRelation.ImageAboveText, .Size = New Size(Gallery.ImageSize.Width + 16, Gallery.ImageSize.Height + If(Gallery.ShowItemText, 36, 12)),
                        .AutoCheck = False, .Tag = item}
                    If item.Image IsNot Nothing AndAlso (item.Image.Width > Gallery.ImageSize.Width OrElse item.Image.Height > Gallery.ImageSize.Height) Then b.Image = New Bitmap(item.Image, Gallery.ImageSize)
                    Dim tip As New ToolTip
                    tip.SetToolTip(b, If(item.Description, item.Caption))
                    AddHandler b.Click, Sub()
                                            Gallery.Click(item)
                                            RebuildItems()
                                        End Sub
                    AddHandler b.DoubleClick, Sub() Gallery.DoubleClick(item)
                    _panel.Controls.Add(b)
                Next
            Next
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
            RebuildItems()
        End Sub
    End Class

    Partial Public Class GalleryControlClient
        Inherits Control
        Public Property GalleryControl As GalleryControl
    End Class
End Namespace
