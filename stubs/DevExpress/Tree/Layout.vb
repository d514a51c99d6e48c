' Stand-in for DevExpress.XtraLayout (LayoutControl, items, groups, splitter/empty/label items) and
' DevExpress.XtraLayout.Utils: a LayoutControl places its items' controls and captions in the items' designed bounds
' (scaled to its size; new items flow below), and saves/restores the items' names, visibility, order and bounds as XML.
Imports System.ComponentModel
Imports System.IO
Imports System.Windows.Forms
Imports DevExpress.XtraLayout.Utils

Namespace DevExpress.XtraLayout.Utils

    ''' <summary>
    ''' This stub has no OnlyInCustomization member (value 2), unlike DevExpress, whose
    ''' LayoutVisibility has that value for items shown only in the customization form; a saved or
    ''' set value of 2 therefore has no name here.
    ''' </summary>
    Public Enum LayoutVisibility
        Always = 0
        Never = 1
        OnlyInRuntime = 3
    End Enum

    Public Structure Padding
        Public Sub New(all As Integer)
            Me.New(all, all, all, all)
        End Sub
        Public Sub New(left As Integer, right As Integer, top As Integer, bottom As Integer)
            Me.Left = left : Me.Right = right : Me.Top = top : Me.Bottom = bottom
        End Sub
        Public Property Left As Integer
        Public Property Right As Integer
        Public Property Top As Integer
        Public Property Bottom As Integer
        Public Property All As Integer
            Get
                Return If(Left = Right AndAlso Right = Top AndAlso Top = Bottom, Left, -1)
            End Get
            Set(value As Integer)
                Left = value : Right = value : Top = value : Bottom = value
            End Set
        End Property
    End Structure

End Namespace

Namespace DevExpress.XtraLayout

    Public Enum SizeConstraintsType
        [Default] = 0
        Custom = 2
    End Enum

    Public Enum InsertType
        Left = 0
        Right = 1
        Top = 2
        Bottom = 3
    End Enum

    ''' <summary>The layout control that owns an item.</summary>
    Public Interface ILayoutControl
        Sub RefreshLayout()
    End Interface

    ''' <summary>An item type registered with RegisterFixedItemType: it creates its own control when added.</summary>
    Public Interface IFixedLayoutControlItem
        Sub OnInitialize()
        Sub OnDestroy()
        Function OnCreateControl() As Control
        ReadOnly Property AllowChangeTextLocation As Boolean
        ReadOnly Property AllowChangeTextVisibility As Boolean
        ReadOnly Property AllowClipText As Boolean
        Property Owner As ILayoutControl
        ReadOnly Property CustomizationName As String
        ReadOnly Property CustomizationImage As Image
    End Interface

    ''' <summary>Caption colours and font (item appearances are AppearanceObject; this one is kept for Extra/Tree.LayoutControl.vb).</summary>
    Partial Public Class LayoutAppearance
        Public Property Font As Font
        Public Property ForeColor As Color = Color.Empty
        Public Property BackColor As Color = Color.Empty
    End Class

    ''' <summary>Common part of layout items and groups: name, caption, bounds, size limits and visibility.</summary>
    <DesignTimeVisible(False), ToolboxItem(False)>
    Partial Public Class BaseLayoutItem
        Inherits Component
        Implements ISupportInitialize

        Private _text As String = String.Empty
        Private _visibility As LayoutVisibility
        Private _textVisible As Boolean = True
        Friend Bounds As Rectangle
        Friend HasBounds As Boolean

        Public Property Name As String = String.Empty
        Public Property Tag As Object
        Public Property TextLocation As DevExpress.Utils.Locations
        Public Property TextSize As Size
        Public Property TextToControlDistance As Integer = 5
        Public Property MinSize As Size
        Public Property MaxSize As Size
        Public Property SizeConstraintsType As SizeConstraintsType
        Public Property AllowHotTrack As Boolean = True
        Public Property Padding As New Utils.Padding(5)
        Public Property Image As Image
        Public Property Owner As ILayoutControl
        Public Property Parent As LayoutGroup
        Public ReadOnly Property AppearanceItemCaption As New DevExpress.Utils.AppearanceObject

        Public Overridable ReadOnly Property TypeName As String
            Get
                Return [GetType]().Name
            End Get
        End Property

        Public Overridable Property Text As String
            Get
                Return _text
            End Get
            Set(value As String)
                _text = If(value, String.Empty)
                Changed()
            End Set
        End Property

        Public Overridable Property CustomizationFormText As String = String.Empty
        ''' <summary>Name of the item's control (fixed items recreate their control from it on restore).</summary>
        Public Overridable Property ControlName As String = String.Empty

        Public Property TextVisible As Boolean
            Get
                Return _textVisible
            End Get
            Set(value As Boolean)
                _textVisible = value
                Changed()
            End Set
        End Property

        Public Property Location As Point
            Get
                Return Bounds.Location
            End Get
            Set(value As Point)
                Bounds.Location = value
                HasBounds = True
                Changed()
            End Set
        End Property

        Public Property Size As Size
            Get
                Return Bounds.Size
            End Get
            Set(value As Size)
                Bounds.Size = value
                HasBounds = True
                Changed()
            End Set
        End Property

        Public Property Width As Integer
            Get
                Return Bounds.Width
            End Get
            Set(value As Integer)
                Size = New Size(value, Bounds.Height)
            End Set
        End Property

        Public Property Height As Integer
            Get
                Return Bounds.Height
            End Get
            Set(value As Integer)
                Size = New Size(Bounds.Width, value)
            End Set
        End Property

        Public Property Visibility As LayoutVisibility
            Get
                Return _visibility
            End Get
            Set(value As LayoutVisibility)
                _visibility = value
                Changed()
            End Set
        End Property

        ''' <summary>True when the item shows at run time (Visibility Always or OnlyInRuntime, and not hidden).</summary>
        Public ReadOnly Property Visible As Boolean
            Get
                Return Not IsHidden AndAlso (_visibility = LayoutVisibility.Always OrElse _visibility = LayoutVisibility.OnlyInRuntime)
            End Get
        End Property

        ''' <summary>A hidden item sits in the customization form's list, out of the layout.</summary>
        Public ReadOnly Property IsHidden As Boolean
            Get
                Return Parent Is Nothing
            End Get
        End Property

        Friend ReadOnly Property LayoutControl As LayoutControl
            Get
                Return TryCast(Owner, LayoutControl)
            End Get
        End Property

        Protected Sub Changed()
            LayoutControl?.RefreshLayout()
        End Sub

        Public Sub HideToCustomization()
            Parent?.Remove(Me)
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

        Public Overrides Function ToString() As String
            Return {CustomizationFormText, Text, Name, TypeName}.First(Function(t) Not String.IsNullOrEmpty(t))
        End Function
    End Class

    ''' <summary>An item that holds one control; its caption (Text) is shown beside it when TextVisible.</summary>
    Partial Public Class LayoutItem
        Inherits BaseLayoutItem
    End Class

    Partial Public Class LayoutControlItem
        Inherits LayoutItem

        Private _control As Control
        Friend ReadOnly CaptionLabel As New Label With {.AutoEllipsis = True, .TextAlign = ContentAlignment.MiddleLeft}

        Public Property ControlAlignment As ContentAlignment = ContentAlignment.TopLeft
        ''' <summary>False: the control keeps its own size inside the item instead of filling it.</summary>
        Public Property FillControlToClientArea As Boolean = True

        Public Property Control As Control
            Get
                Return _control
            End Get
            Set(value As Control)
                If _control IsNot Nothing AndAlso _control IsNot value Then LayoutControl?.Controls.Remove(_control)
                _control = value
                Changed()
            End Set
        End Property
    End Class

    ''' <summary>Blank space between items.</summary>
    Partial Public Class EmptySpaceItem
        Inherits LayoutControlItem
        Public Sub New()
            TextVisible = False
        End Sub
    End Class

    ''' <summary>A bar between items; dragging it moves the border between its neighbours (here it only keeps its place).</summary>
    Partial Public Class SplitterItem
        Inherits EmptySpaceItem
    End Class

    ''' <summary>An item that shows only its caption text.</summary>
    Partial Public Class SimpleLabelItem
        Inherits EmptySpaceItem
        Public Sub New()
            TextVisible = True
        End Sub
    End Class

    ''' <summary>A group of items, with a caption and border when GroupBordersVisible.</summary>
    Partial Public Class LayoutGroup
        Inherits BaseLayoutItem

        Friend ReadOnly Frame As New GroupBox
        Private _captionImage As Image
        Public ReadOnly Property Items As New LayoutGroupItemCollection(Me)
        Public Property GroupBordersVisible As Boolean = True
        Public Property EnableIndentsWithoutBorders As DevExpress.Utils.DefaultBoolean = DevExpress.Utils.DefaultBoolean.Default
        Public Property Expanded As Boolean = True

        Public Property CaptionImage As Image
            Get
                Return _captionImage
            End Get
            Set(value As Image)
                _captionImage = value
                Changed()
            End Set
        End Property

        ''' <summary>Adds an item below the group's other items.</summary>
        Public Function AddItem(item As BaseLayoutItem) As BaseLayoutItem
            Return AddItem(item, Nothing, InsertType.Bottom)
        End Function

        Public Function AddItem() As LayoutControlItem
            Return AddItem(New LayoutControlItem)
        End Function

        Public Function AddItem(text As String, control As Control) As LayoutControlItem
            Return AddItem(New LayoutControlItem With {.Text = text, .Control = control, .Name = If(control?.Name, "") & "item"})
        End Function

        ''' <summary>
        ''' Adds an item beside baseItem, taking half of baseItem's place on the insertType side (a splitter takes a thin
        ''' strip). Beside a splitter, the item takes half of the item on the splitter's other side, and the splitter moves.
        ''' </summary>
        Public Function AddItem(item As BaseLayoutItem, baseItem As BaseLayoutItem, insertType As InsertType) As BaseLayoutItem
            If item.Parent IsNot Nothing Then item.Parent.Remove(item)
            If baseItem Is Nothing OrElse Not Items.Contains(baseItem) Then
                item.HasBounds = False
                Items.Add(item)
                Return item
            End If
            Dim _horz = insertType = InsertType.Left OrElse insertType = InsertType.Right
            Dim _after = insertType = InsertType.Right OrElse insertType = InsertType.Bottom
            Dim _t = Function(r As Rectangle) If(_horz, r, New Rectangle(r.Y, r.X, r.Height, r.Width))
            If Not baseItem.HasBounds Then
                Dim _bounded = Items.ToList().Where(Function(i) i.HasBounds).ToList()
                baseItem.Bounds = New Rectangle(0, _bounded.Select(Function(i) i.Bounds.Bottom).DefaultIfEmpty(0).Max(), Math.Max(400, _bounded.Select(Function(i) i.Bounds.Right).DefaultIfEmpty(0).Max()), 300)
                baseItem.HasBounds = True
            End If
            Dim _s = _t(baseItem.Bounds)
            Dim _from = baseItem
            If TypeOf baseItem Is SplitterItem Then
                _from = If(Items.ToList().FirstOrDefault(Function(i) i IsNot baseItem AndAlso i.HasBounds AndAlso If(_after, _t(i.Bounds).Right = _s.Left, _t(i.Bounds).Left = _s.Right)), baseItem)
            End If
            Dim _b = _t(_from.Bounds)
            Dim _size = If(TypeOf item Is SplitterItem, 6, _b.Width \ 2)
            Dim _new As Rectangle
            If _from Is baseItem Then
                _from.Bounds = _t(New Rectangle(If(_after, _b.X, _b.X + _size), _b.Y, _b.Width - _size, _b.Height))
                _new = New Rectangle(If(_after, _b.Right - _size, _b.X), _b.Y, _size, _b.Height)
            Else
                _from.Bounds = _t(New Rectangle(If(_after, _b.X, _b.X + _size), _b.Y, _b.Width - _size, _b.Height))
                baseItem.Bounds = _t(New Rectangle(_s.X + If(_after, -_size, _size), _s.Y, _s.Width, _s.Height))
                _new = New Rectangle(If(_after, _s.Right - _size, _s.X), _s.Y, _size, _s.Height)
            End If
            item.Bounds = _t(_new)
            item.HasBounds = True
            Items.Insert(Items.IndexOf(baseItem) + If(_after, 1, 0), item)
            Return item
        End Function

        Public Function AddGroup() As LayoutControlGroup
            Return AddItem(New LayoutControlGroup)
        End Function

        Public Function AddGroup(text As String) As LayoutControlGroup
            Return AddItem(New LayoutControlGroup With {.Text = text, .Name = text})
        End Function

        Public Function AddGroup(group As LayoutGroup) As LayoutGroup
            Return AddItem(group)
        End Function

        Public Function AddGroup(group As LayoutGroup, baseItem As BaseLayoutItem, insertType As InsertType) As LayoutGroup
            Return AddItem(group, baseItem, insertType)
        End Function

        Public Sub Remove(item As BaseLayoutItem)
            Items.Remove(item)
        End Sub

        Public Sub Clear()
            For Each _i In Items.ToList()
                Items.Remove(_i)
            Next
        End Sub

        Friend Sub SetOwner(owner As ILayoutControl)
            Me.Owner = owner
            For Each _i In Items
                If TypeOf _i Is LayoutGroup Then CType(_i, LayoutGroup).SetOwner(owner) Else _i.Owner = owner
            Next
        End Sub
    End Class

    Partial Public Class LayoutControlGroup
        Inherits LayoutGroup
    End Class

    ''' <summary>The items of a group; For Each yields Object (late-bound members such as item.Control work).</summary>
    Partial Public Class LayoutGroupItemCollection
        Implements IEnumerable

        Private ReadOnly _group As LayoutGroup
        Private ReadOnly _items As New List(Of BaseLayoutItem)

        Public Sub New(group As LayoutGroup)
            _group = group
        End Sub

        Default Public ReadOnly Property Item(index As Integer) As BaseLayoutItem
            Get
                Return _items(index)
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return _items.Count
            End Get
        End Property

        Public Sub Add(item As BaseLayoutItem)
            Insert(_items.Count, item)
        End Sub

        Public Sub AddRange(items As BaseLayoutItem())
            For Each _i In items
                Add(_i)
            Next
        End Sub

        Public Sub Insert(index As Integer, item As BaseLayoutItem)
            If item.Parent IsNot Nothing AndAlso item.Parent IsNot _group Then item.Parent.Remove(item)
            If Not _items.Contains(item) Then _items.Insert(Math.Min(index, _items.Count), item)
            item.Parent = _group
            If TypeOf item Is LayoutGroup Then CType(item, LayoutGroup).SetOwner(_group.Owner) Else item.Owner = _group.Owner
            _group.LayoutControl?.RefreshLayout()
        End Sub

        Public Sub Remove(item As BaseLayoutItem)
            If Not _items.Remove(item) Then Return
            item.Parent = Nothing
            Dim _lc = _group.LayoutControl
            If _lc IsNot Nothing AndAlso Not _lc.HiddenItems.Contains(item) Then _lc.HiddenItems.Add(item)
            _lc?.RefreshLayout()
        End Sub

        Public Function Contains(item As BaseLayoutItem) As Boolean
            Return _items.Contains(item)
        End Function

        Public Function IndexOf(item As BaseLayoutItem) As Integer
            Return _items.IndexOf(item)
        End Function

        Public Function ToList() As List(Of BaseLayoutItem)
            Return _items.ToList()
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _items.ToList().GetEnumerator()
        End Function
    End Class

    ''' <summary>All items of a layout control (nested ones included, hidden ones too); For Each yields Object.</summary>
    Partial Public Class ReadOnlyItemCollection
        Implements IEnumerable

        Private ReadOnly _list As List(Of BaseLayoutItem)

        Public Sub New(list As List(Of BaseLayoutItem))
            _list = list
        End Sub

        Default Public ReadOnly Property Item(index As Integer) As BaseLayoutItem
            Get
                Return _list(index)
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return _list.Count
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _list.GetEnumerator()
        End Function
    End Class

    Partial Public Class LayoutHitInfo
        Public Property Item As BaseLayoutItem
        Public Property HitPoint As Point
    End Class

    Partial Public Class PopupMenuShowingEventArgs
        Inherits EventArgs
        Public Sub New(menu As DevExpress.Utils.Menu.DXPopupMenu, hitInfo As LayoutHitInfo, point As Point)
            Me.Menu = menu
            Me.HitInfo = hitInfo
            Me.Point = point
        End Sub
        Public Property Menu As DevExpress.Utils.Menu.DXPopupMenu
        Public ReadOnly Property HitInfo As LayoutHitInfo
        Public ReadOnly Property Point As Point
        Public Property Allow As Boolean = True
    End Class
    Public Delegate Sub PopupMenuShowingEventHandler(sender As Object, e As PopupMenuShowingEventArgs)

    Partial Public Class OptionsCustomizationForm
        Public Property DesignTimeCustomizationFormPositionAndSize As Rectangle
        Public Property ShowPropertyGrid As Boolean
    End Class

    Partial Public Class OptionsSerialization
        Public Property DiscardOldItems As Boolean
        Public Property RestoreAppearanceItemCaption As Boolean
        Public Property RestoreAppearanceTabPage As Boolean
        Public Property RestoreGroupPadding As Boolean
        Public Property RestoreGroupSpacing As Boolean
        Public Property RestoreLayoutGroupAppearanceGroup As Boolean
        Public Property RestoreLayoutItemCustomizationFormText As Boolean
        Public Property RestoreLayoutItemPadding As Boolean
        Public Property RestoreLayoutItemSpacing As Boolean
        Public Property RestoreLayoutItemText As Boolean
        Public Property RestoreRootGroupPadding As Boolean
        Public Property RestoreRootGroupSpacing As Boolean
        Public Property RestoreTabbedGroupPadding As Boolean
        Public Property RestoreTabbedGroupSpacing As Boolean
        Public Property RestoreTextToControlDistance As Boolean
    End Class

    Partial Public Class OptionsView
    End Class

    Partial Public Class OptionsItemText
        Public Property TextToControlDistance As Integer = 5
    End Class

End Namespace
