' Stand-in for DevExpress.XtraBars (bar items) and DevExpress.XtraBars.Ribbon: a ribbon shows the items of its
' pages' groups as tool-strip buttons and raises ItemClick (a check item toggles, a sub item or gallery item drops
' down its links); a status bar shows its items as labels.
Imports System.ComponentModel
Imports System.Windows.Forms

Namespace DevExpress.XtraBars

    Partial Public Class ImageUriHolder
        Public Property Uri As String
    End Class

    Partial Public Class BarItem
        Inherits Component

        Friend ReadOnly Views As New List(Of ToolStripItem)
        Private _caption As String = String.Empty

        Private _enabled As Boolean = True

        Public Property Id As Integer
        Public Property Name As String
        ''' <summary>
        ''' Ignored here, because views take only Glyph or LargeGlyph, unlike DevExpress, which can
        ''' take the image from the ribbon's Images by this index.
        ''' </summary>
        Public Property ImageIndex As Integer = -1
        Public Property RibbonStyle As Ribbon.RibbonItemStyles
        Public Property SuperTip As Utils.SuperToolTip
        Public ReadOnly Property ItemAppearance As New Ribbon.GalleryStateAppearances
        Public Property Glyph As System.Drawing.Image
        Public Property LargeGlyph As System.Drawing.Image
        Public ReadOnly Property ImageUri As New ImageUriHolder
        Public Property Caption As String
            Get
                Return _caption
            End Get
            Set(value As String)
                _caption = value
                For Each _view In Views
                    _view.Text = value
                Next
            End Set
        End Property

        Public Property Enabled As Boolean
            Get
                Return _enabled
            End Get
            Set(value As Boolean)
                _enabled = value
                For Each _view In Views
                    _view.Enabled = value
                Next
            End Set
        End Property

        Public Event ItemClick As ItemClickEventHandler

        Friend Overridable Sub RaiseItemClick(e As ItemClickEventArgs)
            RaiseEvent ItemClick(Me, e)
        End Sub
    End Class

    Public Enum CheckBoxVisibility
        None = 0
        BeforeText = 1
        AfterText = 2
    End Enum

    ''' <summary>An item that toggles Checked on each click and raises CheckedChanged when Checked changes.</summary>
    Partial Public Class BarCheckItem
        Inherits BarItem
        Private _checked As Boolean

        Public Property CheckBoxVisibility As CheckBoxVisibility
        Public Event CheckedChanged As ItemClickEventHandler

        Public Property Checked As Boolean
            Get
                Return _checked
            End Get
            Set(value As Boolean)
                SetChecked(value, Nothing)
            End Set
        End Property

        Private Sub SetChecked(value As Boolean, link As BarItemLink)
            If value = _checked Then Return
            _checked = value
            For Each _view In Views
                BarItemViews.ShowChecked(_view, value)
            Next
            RaiseEvent CheckedChanged(Me, New ItemClickEventArgs(Me, link))
        End Sub

        Friend Overrides Sub RaiseItemClick(e As ItemClickEventArgs)
            SetChecked(Not _checked, e.Link)
            MyBase.RaiseItemClick(e)
        End Sub
    End Class

    ''' <summary>An item that drops down the items of its links.</summary>
    Partial Public Class BarSubItem
        Inherits BarItem
        Public ReadOnly Property LinksPersistInfo As New LinksInfo
    End Class

    ''' <summary>An item that drops down the items of its gallery (a click checks the item as the gallery's mode says).</summary>
    Partial Public Class RibbonGalleryBarItem
        Inherits BarItem
        Public ReadOnly Property Gallery As New Ribbon.InRibbonGallery
    End Class

    Public Enum BarButtonStyle
        [Default] = 0
        Check = 1
        DropDown = 2
    End Enum

    Partial Public Class BarButtonItem
        Inherits BarItem
        ''' <summary>
        ''' Ignored here, so a Check-style button does not toggle when clicked, as it does in
        ''' DevExpress.
        ''' </summary>
        Public Property ButtonStyle As BarButtonStyle
        Public Sub New()
        End Sub
        ''' <summary>A button of the manager's items with the given caption.</summary>
        Public Sub New(manager As BarManager, caption As String)
            Me.Caption = caption
            manager?.Items.Add(Me)
        End Sub
    End Class

    Partial Public Class BarStaticItem
        Inherits BarItem
        Public Property TextAlignment As System.Drawing.StringAlignment
    End Class

    Partial Public Class BarItemLink
        Public Sub New(item As BarItem)
            Me.Item = item
        End Sub
        Public ReadOnly Property Item As BarItem
        Public Property BeginGroup As Boolean
    End Class

    Partial Public Class BarItemLinkCollection
        Inherits List(Of BarItemLink)
        Public Overloads Function Add(item As BarItem) As BarItemLink
            Dim _link As New BarItemLink(item)
            MyBase.Add(_link)
            Return _link
        End Function
        Public Overloads Function Add(item As BarItem, beginGroup As Boolean) As BarItemLink
            Dim _link = Add(item)
            _link.BeginGroup = beginGroup
            Return _link
        End Function
    End Class

    Partial Public Class BarItems
        Inherits List(Of BarItem)
        Public Sub AddRange(items As BarItem())
            MyBase.AddRange(items)
        End Sub
    End Class

    Partial Public Class ItemClickEventArgs
        Inherits EventArgs
        Public Sub New(item As BarItem, link As BarItemLink)
            Me.Item = item
            Me.Link = link
        End Sub
        Public ReadOnly Property Item As BarItem
        Public ReadOnly Property Link As BarItemLink
    End Class

    Public Delegate Sub ItemClickEventHandler(sender As Object, e As ItemClickEventArgs)

    ''' <summary>Makes one tool-strip item for a link: a label for a static item, a drop-down for a sub item (its
    ''' links) or a gallery item (its gallery's items), else a button (a menu item inside a drop-down).</summary>
    Friend Module BarItemViews
        Friend Function CreateView(link As BarItemLink, onClick As Action(Of BarItemLink), Optional inMenu As Boolean = False) As ToolStripItem
            Dim _item = link.Item
            Dim _view As ToolStripItem
            If TypeOf _item Is BarStaticItem Then
                _view = New ToolStripStatusLabel(_item.Caption)
            ElseIf TypeOf _item Is BarSubItem OrElse TypeOf _item Is RibbonGalleryBarItem Then
                Dim _drop As ToolStripDropDownItem = If(inMenu, New ToolStripMenuItem(_item.Caption, _item.Glyph),
                    New ToolStripDropDownButton(_item.Caption, If(_item.LargeGlyph, _item.Glyph)) With {.TextImageRelation = TextImageRelation.ImageAboveText})
                If TypeOf _item Is BarSubItem Then
                    For Each _info In CType(_item, BarSubItem).LinksPersistInfo
                        If _info.BeginGroup AndAlso _drop.DropDownItems.Count > 0 Then _drop.DropDownItems.Add(New ToolStripSeparator)
                        _drop.DropDownItems.Add(CreateView(New BarItemLink(_info.Item), onClick, True))
                    Next
                Else
                    Dim _gallery = CType(_item, RibbonGalleryBarItem).Gallery
                    Dim _fill = Sub()
                                    _drop.DropDownItems.Clear()
                                    For Each _galleryItem In _gallery.GetAllItems()
                                        Dim _gi = _galleryItem
                                        _drop.DropDownItems.Add(New ToolStripMenuItem(_gi.Caption, _gi.Image, Sub() _gallery.Click(_gi)) With {.Checked = _gi.Checked})
                                    Next
                                End Sub
                    _fill()
                    AddHandler _drop.DropDownOpening, Sub() _fill()
                End If
                _view = _drop
            Else
                If inMenu Then
                    _view = New ToolStripMenuItem(_item.Caption, _item.Glyph)
                Else
                    _view = New ToolStripButton(_item.Caption, If(_item.LargeGlyph, _item.Glyph)) With {
                        .TextImageRelation = TextImageRelation.ImageAboveText}
                End If
                AddHandler _view.Click, Sub() onClick(link)
                If TypeOf _item Is BarCheckItem Then ShowChecked(_view, CType(_item, BarCheckItem).Checked)
            End If
            _view.Name = _item.Name
            _view.Enabled = _item.Enabled
            _item.Views.Add(_view)
            Return _view
        End Function

        Friend Sub ShowChecked(view As ToolStripItem, value As Boolean)
            If TypeOf view Is ToolStripButton Then CType(view, ToolStripButton).Checked = value
            If TypeOf view Is ToolStripMenuItem Then CType(view, ToolStripMenuItem).Checked = value
        End Sub
    End Module

End Namespace

Namespace DevExpress.XtraBars.Ribbon

    Public Enum RibbonControlStyle
        [Default] = 0
        Office2013 = 3
    End Enum

    <Flags>
    Public Enum RibbonItemStyles
        [Default] = 0
        Large = 1
        SmallWithText = 2
        All = 7
    End Enum

    Public Enum RibbonQuickAccessToolbarLocation
        [Default] = 0
        Below = 2
        Hidden = 3
    End Enum

    Partial Public Class RibbonPageGroup
        Inherits Component
        Public Property Name As String
        Public Property Text As String
        Public Property AllowTextClipping As Boolean = True
        Public Property ShowCaptionButton As Boolean = True
        Public ReadOnly Property ItemLinks As New BarItemLinkCollection
    End Class

    Partial Public Class RibbonPageGroupCollection
        Inherits List(Of RibbonPageGroup)
        Public Overloads Sub AddRange(groups As RibbonPageGroup())
            MyBase.AddRange(groups)
        End Sub
    End Class

    Partial Public Class RibbonPage
        Inherits Component
        Public Property Name As String
        Public Property Text As String
        Public Property MergeOrder As Integer
        Public ReadOnly Property Groups As New RibbonPageGroupCollection
    End Class

    Partial Public Class RibbonPageCollection
        Inherits List(Of RibbonPage)
        Public Overloads Sub AddRange(pages As RibbonPage())
            MyBase.AddRange(pages)
        End Sub
    End Class

    Partial Public Class RibbonOptionsTouch
        Public Property ShowTouchUISelectorInQAT As Boolean
    End Class

    Partial Public Class RibbonQuickAccessToolbar
        Public ReadOnly Property ItemLinks As New BarItemLinkCollection
    End Class

    ''' <summary>The ribbon: a strip docked on top with a button per item link of every page group, then of the
    ''' page header and the quick access toolbar.</summary>
    Partial Public Class RibbonControl
        Inherits Control
        Implements ISupportInitialize

        Private ReadOnly _strip As New ToolStrip With {.Dock = DockStyle.Fill, .GripStyle = ToolStripGripStyle.Hidden,
            .ImageScalingSize = New System.Drawing.Size(32, 32)}

        Public Sub New()
            Dock = DockStyle.Top
            Height = 70
            Controls.Add(_strip)
        End Sub

        Public ReadOnly Property ExpandCollapseItem As New BarButtonItem With {.Name = "ExpandCollapseItem"}
        Public ReadOnly Property Items As New BarItems
        Public ReadOnly Property Pages As New RibbonPageCollection
        Public Property MaxItemId As Integer
        Public Property Images As Object
        Public ReadOnly Property OptionsTouch As New RibbonOptionsTouch
        Public ReadOnly Property PageHeaderItemLinks As New BarItemLinkCollection
        Public ReadOnly Property Toolbar As New RibbonQuickAccessToolbar
        Public Property RibbonStyle As RibbonControlStyle
        Public Property ShowApplicationButton As Utils.DefaultBoolean
        Public Property StatusBar As RibbonStatusBar
        ''' <summary>
        ''' Ignored here, so the quick access toolbar's links are drawn even when Hidden, unlike
        ''' DevExpress.
        ''' </summary>
        Public Property ToolbarLocation As RibbonQuickAccessToolbarLocation

        Public Event ItemClick As ItemClickEventHandler

        ''' <summary>Raises ItemClick on the item and on the ribbon, as a click on the link's button does.</summary>
        Public Sub PerformClick(link As BarItemLink)
            Dim _e As New ItemClickEventArgs(link.Item, link)
            link.Item.RaiseItemClick(_e)
            RaiseEvent ItemClick(Me, _e)
        End Sub

        ''' <summary>
        ''' Every page shows at once on one flat strip, without the page tabs of a DevExpress
        ''' ribbon. The buttons are built only when the control is created, so pages, groups or
        ''' links added later never appear, whereas DevExpress updates the ribbon.
        ''' </summary>
        Private Sub BuildButtons()
            _strip.Items.Clear()
            Dim _groups = Pages.SelectMany(Function(p) p.Groups).Select(Function(g) g.ItemLinks).ToList()
            _groups.Add(PageHeaderItemLinks)
            _groups.Add(Toolbar.ItemLinks)
            For Each _links In _groups
                If _strip.Items.Count > 0 AndAlso _links.Count > 0 Then _strip.Items.Add(New ToolStripSeparator)
                For Each _link In _links
                    If _link.BeginGroup Then _strip.Items.Add(New ToolStripSeparator)
                    _strip.Items.Add(BarItemViews.CreateView(_link, AddressOf PerformClick))
                Next
            Next
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

        Protected Overrides Sub OnCreateControl()
            BuildButtons()
            MyBase.OnCreateControl()
        End Sub
    End Class

    ''' <summary>The status bar: a strip docked at the bottom with a label per item link.</summary>
    Partial Public Class RibbonStatusBar
        Inherits Control

        Private ReadOnly _strip As New StatusStrip With {.Dock = DockStyle.Fill, .SizingGrip = False}

        Public Sub New()
            Dock = DockStyle.Bottom
            Height = 23
            Controls.Add(_strip)
        End Sub

        Public ReadOnly Property ItemLinks As New BarItemLinkCollection
        Public Property Ribbon As RibbonControl

        Protected Overrides Sub OnCreateControl()
            _strip.Items.Clear()
            For Each _link In ItemLinks
                ' Clicks go only through the linked Ribbon, so with Ribbon unset no ItemClick is
                ' raised at all, whereas a DevExpress status bar item raises its own ItemClick
                ' without a ribbon.
                _strip.Items.Add(BarItemViews.CreateView(_link, Sub(l) Ribbon?.PerformClick(l)))
            Next
            MyBase.OnCreateControl()
        End Sub
    End Class

    Partial Public Class RibbonForm
        Inherits Form
        Public Property FormBorderEffect As XtraEditors.FormBorderEffect
        Public Property Ribbon As RibbonControl
        Public Property StatusBar As RibbonStatusBar
    End Class

End Namespace
