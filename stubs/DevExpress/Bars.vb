' Stand-in for DevExpress.XtraBars (bar items) and DevExpress.XtraBars.Ribbon: a ribbon shows the items of its
' pages' groups as tool-strip buttons and raises ItemClick; a status bar shows its items as labels.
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

        Public Property Id As Integer
        Public Property Name As String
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

        Public Event ItemClick As ItemClickEventHandler

        Friend Sub RaiseItemClick(e As ItemClickEventArgs)
            RaiseEvent ItemClick(Me, e)
        End Sub
    End Class

    Partial Public Class BarButtonItem
        Inherits BarItem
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
    End Class

    Partial Public Class BarItemLinkCollection
        Inherits List(Of BarItemLink)
        Public Overloads Function Add(item As BarItem) As BarItemLink
            Dim _link As New BarItemLink(item)
            MyBase.Add(_link)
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

    ''' <summary>Makes one tool-strip item for a link: a label for a static item, else a button.</summary>
    Friend Module BarItemViews
        Friend Function CreateView(link As BarItemLink, onClick As Action(Of BarItemLink)) As ToolStripItem
            Dim _item = link.Item
            Dim _view As ToolStripItem
            If TypeOf _item Is BarStaticItem Then
                _view = New ToolStripStatusLabel(_item.Caption)
            Else
                _view = New ToolStripButton(_item.Caption, If(_item.LargeGlyph, _item.Glyph)) With {
                    .TextImageRelation = TextImageRelation.ImageAboveText}
                AddHandler _view.Click, Sub() onClick(link)
            End If
            _view.Name = _item.Name
            _item.Views.Add(_view)
            Return _view
        End Function
    End Module

End Namespace

Namespace DevExpress.XtraBars.Ribbon

    Public Enum RibbonControlStyle
        [Default] = 0
        Office2007 = 1
        Office2010 = 2
        Office2013 = 3
        TabletOffice = 4
        OfficeUniversal = 5
    End Enum

    Public Enum RibbonQuickAccessToolbarLocation
        [Default] = 0
        Above = 1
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

    ''' <summary>The ribbon: a strip docked on top with a button per item link of every page group.</summary>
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
        Public Property RibbonStyle As RibbonControlStyle
        Public Property ShowApplicationButton As Utils.DefaultBoolean
        Public Property StatusBar As RibbonStatusBar
        Public Property ToolbarLocation As RibbonQuickAccessToolbarLocation

        Public Event ItemClick As ItemClickEventHandler

        ''' <summary>Raises ItemClick on the item and on the ribbon, as a click on the link's button does.</summary>
        Public Sub PerformClick(link As BarItemLink)
            Dim _e As New ItemClickEventArgs(link.Item, link)
            link.Item.RaiseItemClick(_e)
            RaiseEvent ItemClick(Me, _e)
        End Sub

        Private Sub BuildButtons()
            _strip.Items.Clear()
            For Each _page In Pages
                For Each _group In _page.Groups
                    If _strip.Items.Count > 0 Then _strip.Items.Add(New ToolStripSeparator)
                    For Each _link In _group.ItemLinks
                        _strip.Items.Add(BarItemViews.CreateView(_link, AddressOf PerformClick))
                    Next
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
                _strip.Items.Add(BarItemViews.CreateView(_link, Sub(l) Ribbon?.PerformClick(l)))
            Next
            MyBase.OnCreateControl()
        End Sub
    End Class

    Partial Public Class RibbonForm
        Inherits Form
        Public Property Ribbon As RibbonControl
        Public Property StatusBar As RibbonStatusBar
    End Class

End Namespace
