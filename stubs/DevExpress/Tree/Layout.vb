' Stand-in for DevExpress.XtraLayout (LayoutControl, items, groups, splitter/empty/label items) and
' DevExpress.XtraLayout.Utils: a LayoutControl places its items' controls and captions in the items' designed bounds
' (scaled to its size; new items flow below), and saves/restores the items' names, visibility, order and bounds as XML.
Imports System.ComponentModel
Imports System.IO
Imports System.Windows.Forms
Imports DevExpress.XtraLayout.Utils

Namespace DevExpress.XtraLayout.Utils

    Public Enum LayoutVisibility
        Always = 0
        Never = 1
        OnlyInCustomization = 2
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
        SupportHorzAlignment = 1
        Custom = 2
    End Enum

    Public Enum InsertType
        Left = 0
        Right = 1
        Top = 2
        Bottom = 3
    End Enum

    Public Enum TextAlignModeItem
        UseParentOptions = 0
        AutoSize = 1
        CustomSize = 2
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
        Public Property TextAlignMode As TextAlignModeItem
        Public Property MinSize As Size
        Public Property MaxSize As Size
        Public Property SizeConstraintsType As SizeConstraintsType
        Public Property AllowHotTrack As Boolean = True
        Public Property ShowInCustomizationForm As Boolean = True
        Public Property Padding As New Utils.Padding(5)
        Public Property Spacing As New Utils.Padding(0)
        Public Property OptionsToolTip As Object
        Public Property Image As Image
        Public Property Owner As ILayoutControl
        Public Property Parent As LayoutGroup
        Public ReadOnly Property AppearanceItemCaption As New DevExpress.Utils.AppearanceObject
        Public Property ImageAlignment As ContentAlignment = ContentAlignment.MiddleLeft
        Public Property ImageToTextDistance As Integer = 5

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

        Public ReadOnly Property IsGroup As Boolean
            Get
                Return TypeOf Me Is LayoutGroup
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

        Public Sub RestoreFromCustomization(baseItem As BaseLayoutItem, insertType As InsertType)
            Dim _group = If(baseItem?.Parent, LayoutControl?.Root)
            _group?.AddItem(Me, baseItem, insertType)
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

        Public Overrides Function ToString() As String
            Return If(String.IsNullOrEmpty(CustomizationFormText), If(String.IsNullOrEmpty(Text), Name, Text), CustomizationFormText)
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
        Public Property ControlMinSize As Size
        Public Property ControlMaxSize As Size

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
        Public Property IsVertical As Boolean
    End Class

    ''' <summary>An item that shows only its caption text.</summary>
    Partial Public Class SimpleLabelItem
        Inherits EmptySpaceItem
        Public Sub New()
            TextVisible = True
        End Sub
    End Class

    Partial Public Class SimpleSeparator
        Inherits EmptySpaceItem
    End Class

    ''' <summary>A group of items, with a caption and border when GroupBordersVisible.</summary>
    Partial Public Class LayoutGroup
        Inherits BaseLayoutItem

        Friend ReadOnly Frame As New GroupBox
        Private _captionImage As Image
        Public ReadOnly Property Items As New LayoutGroupItemCollection(Me)
        Public Property GroupBordersVisible As Boolean = True
        Public Property EnableIndentsWithoutBorders As DevExpress.Utils.DefaultBoolean = DevExpress.Utils.DefaultBoolean.Default
        Public Property ExpandButtonVisible As Boolean
        Public Property Expanded As Boolean = True
        Public Property DefaultLayoutType As Object
        Public ReadOnly Property AppearanceGroup As New DevExpress.Utils.AppearanceObject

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

        ''' <summary>Adds an item beside baseItem: it takes the half of baseItem's place on the insertType side.</summary>
        Public Function AddItem(item As BaseLayoutItem, baseItem As BaseLayoutItem, insertType As InsertType) As BaseLayoutItem
            If item.Parent IsNot Nothing Then item.Parent.Remove(item)
            If baseItem IsNot Nothing AndAlso Items.Contains(baseItem) Then
                Dim _b = baseItem.Bounds
                Select Case insertType
                    Case InsertType.Left, InsertType.Right
                        Dim _w = _b.Width \ 2
                        baseItem.Bounds = New Rectangle(If(insertType = InsertType.Right, _b.X, _b.X + _w), _b.Y, _b.Width - _w, _b.Height)
                        item.Bounds = New Rectangle(If(insertType = InsertType.Right, _b.X + _b.Width - _w, _b.X), _b.Y, _w, _b.Height)
                    Case Else
                        Dim _h = _b.Height \ 2
                        baseItem.Bounds = New Rectangle(_b.X, If(insertType = InsertType.Bottom, _b.Y, _b.Y + _h), _b.Width, _b.Height - _h)
                        item.Bounds = New Rectangle(_b.X, If(insertType = InsertType.Bottom, _b.Y + _b.Height - _h, _b.Y), _b.Width, _h)
                End Select
                item.HasBounds = True
                Items.Insert(Items.IndexOf(baseItem) + If(insertType = InsertType.Right OrElse insertType = InsertType.Bottom, 1, 0), item)
            Else
                item.HasBounds = False
                Items.Add(item)
            End If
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
    Public Class LayoutGroupItemCollection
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

        Public Function FindByName(name As String) As BaseLayoutItem
            Return _items.FirstOrDefault(Function(i) i.Name = name)
        End Function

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
    Public Class ReadOnlyItemCollection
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

        Public Function FindByName(name As String) As BaseLayoutItem
            Return _list.FirstOrDefault(Function(i) i.Name = name)
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _list.GetEnumerator()
        End Function
    End Class

    Public Class LayoutHitInfo
        Public Property Item As BaseLayoutItem
        Public Property HitPoint As Point
    End Class

    Public Class PopupMenuShowingEventArgs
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

    Public Class OptionsCustomizationForm
        Public Property DesignTimeCustomizationFormPositionAndSize As Rectangle
        Public Property ShowPropertyGrid As Boolean
        Public Property ShowLoadButton As Boolean = True
        Public Property ShowSaveButton As Boolean = True
        Public Property ShowUndoButton As Boolean = True
        Public Property ShowRedoButton As Boolean = True
        Public Property EnableUndoManager As Boolean = True
        Public Property AllowHandleDeleteKey As Boolean = True
    End Class

    Public Class OptionsSerialization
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

    Public Class OptionsView
        Public Property UseDefaultDragAndDropRendering As Boolean = True
        Public Property AllowItemSkinning As Boolean = True
        Public Property ShareLookAndFeelWithChildren As Boolean = True
        Public Property EnableIndentsInGroupsWithoutBorders As Boolean
        Public Property DrawItemBorders As Boolean
        Public Property HighlightFocusedItem As Boolean
    End Class

    Public Class OptionsItemText
        Public Property TextAlignMode As Object
        Public Property TextToControlDistance As Integer = 5
    End Class

    Public Class OptionsFocus
        Public Property EnableAutoTabOrder As Boolean = True
    End Class

End Namespace
