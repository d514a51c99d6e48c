' Stand-in for DevExpress.XtraLayout.LayoutControl, DevExpress.XtraLayout.Customization (customization form, buttons
' panel) and the property-grid wrapper: places the items, saves/restores them as XML, lists hidden and fixed items.
Imports System.ComponentModel
Imports System.IO
Imports System.Windows.Forms
Imports DevExpress.XtraLayout.Utils

Namespace DevExpress.XtraLayout

    ''' <summary>Object shown in the customization form's property grid in place of a layout item (WrappedObject).</summary>
    Partial Public Class BasePropertyGridObjectWrapper
        <Browsable(False)>
        Public Property WrappedObject As Object
        Public Overridable Function Clone() As BasePropertyGridObjectWrapper
            Return CType(MemberwiseClone(), BasePropertyGridObjectWrapper)
        End Function
    End Class

    ''' <summary>
    ''' Places the controls of its Root group's items: items keep their designed bounds, scaled to the control's width;
    ''' extra height goes to the tall (non single-line) items. Items added without bounds go below the others.
    ''' </summary>
    Partial Public Class LayoutControl
        Inherits ScrollableControl
        Implements ILayoutControl, ISupportInitialize

        Private _root As LayoutControlGroup
        Private _updates As Integer
        Private _arranging As Boolean
        ''' <summary>The form's autoscaling applied so far: items' bounds are in scaled pixels, saved layouts in designed ones.</summary>
        Private _scale As New SizeF(1, 1)
        Private ReadOnly _captions As New List(Of Control)
        Friend ReadOnly HiddenItems As New List(Of BaseLayoutItem)
        Friend ReadOnly FixedItemTypes As New List(Of Type)
        Friend ReadOnly PropertyGridWrappers As New Dictionary(Of Type, Type)
        Friend UserCustomizationFormType As Type

        Public Sub New()
            AutoScroll = True
            Root = New LayoutControlGroup With {.Name = "Root", .GroupBordersVisible = False, .TextVisible = False}
        End Sub

        Public ReadOnly Property OptionsCustomizationForm As New OptionsCustomizationForm
        Public ReadOnly Property OptionsSerialization As New OptionsSerialization
        Public ReadOnly Property OptionsView As New OptionsView
        Public ReadOnly Property OptionsItemText As New OptionsItemText
        Public Property AllowCustomizationMenu As Boolean = True
        Public Property MenuManager As Object
        Public Property LookAndFeel As Object
        Public Property CustomizationForm As Customization.CustomizationForm

        Public Property Root As LayoutControlGroup
            Get
                Return _root
            End Get
            Set(value As LayoutControlGroup)
                _root = value
                _root?.SetOwner(Me)
                RefreshLayout()
            End Set
        End Property

        ''' <summary>Every item: those in the layout (groups included) and the hidden ones.</summary>
        Public ReadOnly Property Items As ReadOnlyItemCollection
            Get
                Return New ReadOnlyItemCollection(AllItems())
            End Get
        End Property

        Friend Function AllItems() As List(Of BaseLayoutItem)
            Dim _list As New List(Of BaseLayoutItem)
            Dim _add As Action(Of BaseLayoutItem) = Sub(i)
                                                        _list.Add(i)
                                                        If TypeOf i Is LayoutGroup Then CType(i, LayoutGroup).Items.ToList().ForEach(_add)
                                                    End Sub
            If _root IsNot Nothing Then _add(_root)
            For Each _h In HiddenItems.Where(Function(h) h.Parent Is Nothing).ToList()
                _add(_h)
            Next
            Return _list
        End Function

        Public Function AddItem(item As BaseLayoutItem) As BaseLayoutItem
            Return Root.AddItem(item)
        End Function

        Public Function AddItem() As LayoutControlItem
            Return Root.AddItem()
        End Function

        Public Function AddItem(text As String, control As Control) As LayoutControlItem
            Return Root.AddItem(text, control)
        End Function

        Public Function AddItem(item As BaseLayoutItem, baseItem As BaseLayoutItem, insertType As InsertType) As BaseLayoutItem
            Return If(baseItem?.Parent, Root).AddItem(item, baseItem, insertType)
        End Function

        Public Function AddGroup() As LayoutControlGroup
            Return Root.AddGroup()
        End Function

        Public Function AddGroup(text As String) As LayoutControlGroup
            Return Root.AddGroup(text)
        End Function

        Public Function AddGroup(group As LayoutGroup, baseItem As BaseLayoutItem, insertType As InsertType) As LayoutGroup
            Return If(baseItem?.Parent, Root).AddItem(group, baseItem, insertType)
        End Function

        Public Function GetItemByControl(control As Control) As LayoutControlItem
            Return AllItems().OfType(Of LayoutControlItem).FirstOrDefault(Function(i) i.Control Is control)
        End Function

        Public Sub Clear()
            Root.Clear()
            HiddenItems.Clear()
        End Sub

        Public Sub RegisterFixedItemType(itemType As Type)
            If Not FixedItemTypes.Contains(itemType) Then FixedItemTypes.Add(itemType)
        End Sub

        Public Sub RegisterCustomPropertyGridWrapper(itemType As Type, wrapperType As Type)
            PropertyGridWrappers(itemType) = wrapperType
        End Sub

        Public Sub RegisterUserCustomizatonForm(formType As Type)
            UserCustomizationFormType = formType
        End Sub

        ''' <summary>The object the property grid shows for an item: a new registered wrapper around it, or the item.</summary>
        Friend Function PropertyGridObject(item As BaseLayoutItem) As Object
            Dim _t = item.GetType()
            While _t IsNot Nothing
                If PropertyGridWrappers.ContainsKey(_t) Then
                    Dim _w = CType(Activator.CreateInstance(PropertyGridWrappers(_t)), BasePropertyGridObjectWrapper)
                    _w.WrappedObject = item
                    Return _w
                End If
                _t = _t.BaseType
            End While
            Return item
        End Function

        ''' <summary>Creates an item of a registered fixed type with its own control.</summary>
        Friend Function CreateFixedItem(itemType As Type, name As String) As BaseLayoutItem
            Dim _item = CType(Activator.CreateInstance(itemType), BaseLayoutItem)
            _item.Name = name
            _item.Owner = Me
            Dim _fixed = TryCast(_item, IFixedLayoutControlItem)
            If _fixed IsNot Nothing Then
                _fixed.OnInitialize()
                If TypeOf _item Is LayoutControlItem Then CType(_item, LayoutControlItem).Control = _fixed.OnCreateControl()
            End If
            Return _item
        End Function

        Public Sub ShowCustomizationForm()
            If CustomizationForm Is Nothing OrElse CustomizationForm.IsDisposed Then
                CustomizationForm = If(UserCustomizationFormType IsNot Nothing, CType(Activator.CreateInstance(UserCustomizationFormType), Customization.CustomizationForm), New Customization.CustomizationForm)
                CustomizationForm.Attach(Me)
            End If
            CustomizationForm.Show(FindForm())
        End Sub

        Public Event PopupMenuShowing As PopupMenuShowingEventHandler

        Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
            MyBase.OnMouseDown(e)
            If e.Button = MouseButtons.Right Then ShowMenu(e.Location, ItemAt(e.Location))
        End Sub

        ''' <summary>Raises PopupMenuShowing for an item and shows the menu (a DXPopupMenu) the handlers filled.</summary>
        Friend Sub ShowMenu(pt As Point, item As BaseLayoutItem)
            If Not AllowCustomizationMenu Then Return
            Dim _e As New PopupMenuShowingEventArgs(New DevExpress.Utils.Menu.DXPopupMenu, New LayoutHitInfo With {.Item = item, .HitPoint = pt}, pt)
            RaiseEvent PopupMenuShowing(Me, _e)
            If _e.Allow AndAlso _e.Menu IsNot Nothing AndAlso _e.Menu.Items.Count > 0 Then _e.Menu.ShowPopup(Me, pt)
        End Sub

        Private Function ItemAt(pt As Point) As BaseLayoutItem
            Return AllItems().Where(Function(i) i.Parent IsNot Nothing AndAlso i.ShownBounds.Contains(pt)).OrderBy(Function(i) i.ShownBounds.Width * i.ShownBounds.Height).FirstOrDefault()
        End Function

#Region "Arranging"
        Public Sub BeginUpdate()
            _updates += 1
        End Sub

        Public Sub EndUpdate()
            If _updates > 0 Then _updates -= 1
            RefreshLayout()
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
            BeginUpdate()
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            EndUpdate()
        End Sub

        Public Sub BestFit()
            ' In this stub this only places the items again with the bounds they already have; the
            ' DevExpress control's BestFit resizes the items to fit their contents.
            RefreshLayout()
        End Sub

        Protected Overrides Sub OnResize(e As EventArgs)
            MyBase.OnResize(e)
            RefreshLayout()
        End Sub

        ''' <summary>The items place the controls: autoscaling scales the items and the controls, then places them again.</summary>
        Protected Overrides ReadOnly Property ScaleChildren As Boolean
            Get
                Return False
            End Get
        End Property

        Protected Overrides Sub ScaleControl(factor As SizeF, specified As BoundsSpecified)
            BeginUpdate()
            _scale = New SizeF(_scale.Width * factor.Width, _scale.Height * factor.Height)
            For Each _i In AllItems()
                _i.Bounds = Scaled(_i.Bounds, factor)
            Next
            For Each _c As Control In Controls
                _c.Scale(factor)
            Next
            MyBase.ScaleControl(factor, specified)
            EndUpdate()
        End Sub

        Private Shared Function Scaled(r As Rectangle, factor As SizeF) As Rectangle
            Return Rectangle.FromLTRB(CInt(r.Left * factor.Width), CInt(r.Top * factor.Height), CInt(r.Right * factor.Width), CInt(r.Bottom * factor.Height))
        End Function

        Protected Overrides Sub OnControlAdded(e As ControlEventArgs)
            MyBase.OnControlAdded(e)
            If Not _arranging Then RefreshLayout()
        End Sub

        Public Sub RefreshLayout() Implements ILayoutControl.RefreshLayout
            If _updates > 0 OrElse _arranging OrElse _root Is Nothing Then Return
            _arranging = True
            SuspendLayout()
            Try
                For Each _c In _captions
                    Controls.Remove(_c)
                Next
                _captions.Clear()
                Dim _h = DesignHeight(_root)
                AutoScrollMinSize = New Size(0, If(_h > ClientSize.Height, _h, 0))
                Dim _area = New Rectangle(AutoScrollPosition, ClientSize)
                ' content taller than the view: the vertical scroll bar takes its width (Mono's client size keeps it)
                If _h > ClientSize.Height AndAlso Width - ClientSize.Width < SystemInformation.VerticalScrollBarWidth Then _area.Width -= SystemInformation.VerticalScrollBarWidth
                If _h > ClientSize.Height Then _area.Height = _h
                Place(_root, _area)
                For Each _i In AllItems().OfType(Of LayoutControlItem).Where(Function(i) i.Control IsNot Nothing AndAlso Not IsShown(i))
                    _i.Control.Visible = False
                Next
            Finally
                ResumeLayout()
                _arranging = False
            End Try
        End Sub

        Private Shared Function IsShown(item As BaseLayoutItem) As Boolean
            Dim _i = item
            While _i IsNot Nothing
                If Not _i.Visible AndAlso _i.Parent IsNot Nothing Then Return False
                If _i.Parent Is Nothing Then Return TypeOf _i Is LayoutGroup AndAlso _i.Owner IsNot Nothing AndAlso CType(_i.Owner, LayoutControl).Root Is _i
                _i = _i.Parent
            End While
            Return False
        End Function

        ''' <summary>Height an item needs when it has no designed bounds.</summary>
        Private Function PreferredHeight(item As BaseLayoutItem) As Integer
            If TypeOf item Is LayoutGroup Then
                Return DesignHeight(CType(item, LayoutGroup)) + If(CType(item, LayoutGroup).GroupBordersVisible, 30, 0)
            End If
            Dim _c = TryCast(item, LayoutControlItem)?.Control
            Dim _h = If(_c Is Nothing, 24, Math.Max(_c.Height, 20) + 4)
            If item.MinSize.Height > 0 Then _h = Math.Max(_h, item.MinSize.Height)
            If item.MaxSize.Height > 0 Then _h = Math.Min(_h, item.MaxSize.Height)
            If item.TextVisible AndAlso TopText(item) Then _h += 16
            Return _h
        End Function

        Private Shared Function TopText(item As BaseLayoutItem) As Boolean
            Return item.TextLocation = DevExpress.Utils.Locations.Top
        End Function

        ''' <summary>Gives bounds to the group's items that have none (below the others) and returns the group's height.</summary>
        Private Function DesignHeight(group As LayoutGroup) As Integer
            Dim _items = group.Items.ToList().Where(Function(i) i.Visible).ToList()
            Dim _w = _items.Where(Function(i) i.HasBounds).Select(Function(i) i.Bounds.Right).DefaultIfEmpty(0).Max()
            If _w <= 0 Then _w = Math.Max(If(group.HasBounds, group.Bounds.Width, ClientSize.Width), 100)
            For Each _i In _items.Where(Function(i) Not i.HasBounds)
                Dim _bottom = _items.Where(Function(i) i.HasBounds).Select(Function(i) i.Bounds.Bottom).DefaultIfEmpty(0).Max()
                _i.Bounds = New Rectangle(0, _bottom, _w, PreferredHeight(_i))
                _i.HasBounds = True
            Next
            Return _items.Select(Function(i) i.Bounds.Bottom).DefaultIfEmpty(0).Max()
        End Function

        ''' <summary>True for items that keep their designed height (one-line editors, buttons, labels, splitters).</summary>
        Private Shared Function FixedHeight(item As BaseLayoutItem) As Boolean
            If item.SizeConstraintsType = SizeConstraintsType.Custom AndAlso item.MaxSize.Height > 0 Then Return True
            If TypeOf item Is LayoutGroup Then Return False
            Return item.Bounds.Height <= 34
        End Function

        Private Sub Place(group As LayoutGroup, area As Rectangle)
            Dim _items = group.Items.ToList().Where(Function(i) i.Visible).ToList()
            DesignHeight(group)
            If _items.Count = 0 Then Return
            Dim _x0 = _items.Min(Function(i) i.Bounds.Left), _y0 = _items.Min(Function(i) i.Bounds.Top)
            Dim _dw = Math.Max(1, _items.Max(Function(i) i.Bounds.Right) - _x0)
            Dim _dh = _items.Max(Function(i) i.Bounds.Bottom) - _y0
            Dim _cuts = _items.SelectMany(Function(i) {i.Bounds.Top - _y0, i.Bounds.Bottom - _y0}).Distinct().OrderBy(Function(v) v).ToList()
            Dim _grow As New Dictionary(Of Integer, Double)
            Dim _stretch As New List(Of Integer)
            For k = 0 To _cuts.Count - 2
                Dim _a = _cuts(k), _b = _cuts(k + 1)
                Dim _cover = _items.Where(Function(i) i.Bounds.Top - _y0 <= _a AndAlso i.Bounds.Bottom - _y0 >= _b).ToList()
                If _cover.Count > 0 AndAlso Not _cover.Any(AddressOf FixedHeight) Then _stretch.Add(k)
            Next
            Dim _extra = area.Height - _dh
            Dim _len = _stretch.Sum(Function(k) _cuts(k + 1) - _cuts(k))
            Dim _mapY = Function(y As Integer) As Integer
                            Dim _r As Double = y - _y0
                            If _extra > 0 AndAlso _len > 0 Then
                                For Each k In _stretch
                                    If _cuts(k + 1) <= y - _y0 Then _r += _extra * (_cuts(k + 1) - _cuts(k)) / _len
                                Next
                            End If
                            Return area.Y + CInt(_r)
                        End Function
            Dim _mapX = Function(x As Integer) area.X + CInt((x - _x0) * CDbl(area.Width) / _dw)
            For Each _i In _items
                Dim _r = Rectangle.FromLTRB(_mapX(_i.Bounds.Left), _mapY(_i.Bounds.Top), _mapX(_i.Bounds.Right), _mapY(_i.Bounds.Bottom))
                _i.ShownBounds = _r
                If TypeOf _i Is LayoutGroup Then
                    Dim _g = CType(_i, LayoutGroup)
                    If _g.GroupBordersVisible Then
                        _g.Frame.Text = If(_g.TextVisible, _g.Text, "")
                        _g.Frame.Bounds = _r
                        AddCaption(_g.Frame, _g)
                        _g.Frame.SendToBack()
                        _r = Rectangle.FromLTRB(_r.Left + 6, _r.Top + 18, _r.Right - 6, _r.Bottom - 6)
                    End If
                    Place(_g, _r)
                    Continue For
                End If
                Dim _item = TryCast(_i, LayoutControlItem)
                If _item Is Nothing Then Continue For
                _r = Rectangle.FromLTRB(_r.Left + 2, _r.Top + 2, _r.Right - 2, _r.Bottom - 2)
                If _item.SizeConstraintsType = SizeConstraintsType.Custom AndAlso _item.MaxSize.Width > 0 AndAlso _r.Width > _item.MaxSize.Width Then
                    _r = New Rectangle(_r.X + (_r.Width - _item.MaxSize.Width) \ 2, _r.Y, _item.MaxSize.Width, _r.Height)
                End If
                If _item.TextVisible AndAlso (_item.Control IsNot Nothing OrElse TypeOf _item Is SimpleLabelItem) Then
                    Dim _label = _item.CaptionLabel
                    _label.Text = _item.Text
                    Dim _app = _item.AppearanceItemCaption
                    If _app.Options.UseFont AndAlso _app.Font IsNot Nothing Then _label.Font = _app.Font
                    If _app.ForeColor <> Color.Empty Then _label.ForeColor = _app.ForeColor
                    If _item.Control Is Nothing Then
                        _label.Bounds = _r
                    ElseIf TopText(_item) Then
                        _label.Bounds = New Rectangle(_r.X, _r.Y, _r.Width, 16)
                        _r = Rectangle.FromLTRB(_r.Left, _r.Top + 16, _r.Right, _r.Bottom)
                    Else
                        Dim _tw = If(_item.TextSize.Width > 0, _item.TextSize.Width, TextRenderer.MeasureText(_item.Text, _label.Font).Width + 2)
                        _label.Bounds = New Rectangle(_r.X, _r.Y, _tw, Math.Min(_r.Height, 22))
                        _r = Rectangle.FromLTRB(Math.Min(_r.Right, _r.Left + _tw + _item.TextToControlDistance), _r.Top, _r.Right, _r.Bottom)
                    End If
                    AddCaption(_label, _item)
                End If
                If _item.Control IsNot Nothing Then
                    If _item.Control.Parent IsNot Me Then Controls.Add(_item.Control)
                    If Not _item.FillControlToClientArea Then _r.Size = New Size(Math.Min(_r.Width, _item.Control.Width), Math.Min(_r.Height, _item.Control.Height))
                    _item.Control.Bounds = _r
                    _item.Control.Visible = True
                End If
            Next
        End Sub

        Private Sub AddCaption(caption As Control, item As BaseLayoutItem)
            If caption.Tag Is Nothing Then
                caption.Tag = item
                AddHandler caption.MouseDown, Sub(s, e) If e.Button = MouseButtons.Right Then ShowMenu(PointToClient(CType(s, Control).PointToScreen(e.Location)), item)
            End If
            Controls.Add(caption)
            _captions.Add(caption)
        End Sub
#End Region

#Region "Layout XML"
        Private Function ItemXml(item As BaseLayoutItem) As XElement
            Dim _d = Scaled(item.Bounds, New SizeF(1 / _scale.Width, 1 / _scale.Height))
            Dim _x As New XElement(If(TypeOf item Is LayoutGroup, "Group", "Item"),
                New XAttribute("Name", item.Name), New XAttribute("Type", item.GetType().FullName),
                New XAttribute("Text", If(item.Text, "")), New XAttribute("TextVisible", item.TextVisible),
                New XAttribute("CustomizationFormText", If(item.CustomizationFormText, "")), New XAttribute("ControlName", If(item.ControlName, "")),
                New XAttribute("Visibility", item.Visibility), New XAttribute("Bounds", $"{_d.X},{_d.Y},{_d.Width},{_d.Height}"))
            If TypeOf item Is LayoutGroup Then
                _x.Add(New XAttribute("GroupBordersVisible", CType(item, LayoutGroup).GroupBordersVisible))
                _x.Add(CType(item, LayoutGroup).Items.ToList().Select(AddressOf ItemXml))
            End If
            Return _x
        End Function

        ''' <summary>Writes the items (names, types, captions, visibility, order and bounds) and the hidden items as XML.</summary>
        Public Sub SaveLayoutToStream(stream As Stream)
            ' The XML written here uses this stub's own element and attribute names under a
            ' LayoutControl root, not the DevExpress XtraSerializer layout format. A layout file
            ' saved by the DevExpress control therefore cannot be restored by this stub, and this
            ' stub's files cannot be read by the DevExpress control.
            Dim _x As New XElement("LayoutControl", ItemXml(Root), New XElement("Hidden", HiddenItems.Where(Function(i) i.Parent Is Nothing).Select(AddressOf ItemXml)))
            _x.Save(stream)
        End Sub

        Public Sub SaveLayoutToXml(xmlFile As String)
            Using _fs As New FileStream(xmlFile, FileMode.Create)
                SaveLayoutToStream(_fs)
            End Using
        End Sub

        Public Sub SaveLayoutToRegistry(path As String)
            Using _ms As New MemoryStream
                SaveLayoutToStream(_ms)
                Using _key = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(path)
                    _key.SetValue("Layout", System.Text.Encoding.UTF8.GetString(_ms.ToArray()))
                End Using
            End Using
        End Sub

        Public Sub RestoreLayoutFromRegistry(path As String)
            Using _key = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(path)
                Dim _s = CStr(_key?.GetValue("Layout"))
                If String.IsNullOrEmpty(_s) Then Return
                Using _ms As New MemoryStream(System.Text.Encoding.UTF8.GetBytes(_s))
                    RestoreLayoutFromStream(_ms)
                End Using
            End Using
        End Sub

        Public Sub RestoreLayoutFromXml(xmlFile As String)
            Using _fs As New FileStream(xmlFile, FileMode.Open, FileAccess.Read)
                RestoreLayoutFromStream(_fs)
            End Using
        End Sub

        ''' <summary>
        ''' Puts the items back as a saved layout has them, matched by Name. Saved items of a registered fixed type that
        ''' do not exist are created (ControlName, CustomizationFormText, Text), as are groups, splitters, empty and
        ''' label items. Existing items the layout does not name are hidden (DiscardOldItems) or stay at the bottom.
        ''' </summary>
        Public Sub RestoreLayoutFromStream(stream As Stream)
            Dim _x = XElement.Load(stream)
            Dim _known = AllItems().Where(Function(i) Not String.IsNullOrEmpty(i.Name)).GroupBy(Function(i) i.Name).ToDictionary(Function(g) g.Key, Function(g) g.First())
            Dim _used As New HashSet(Of BaseLayoutItem)
            BeginUpdate()
            Try
                Dim _rootX = _x.Element("Group")
                If _rootX Is Nothing Then Return
                For Each _i In _known.Values.Where(Function(i) i.Parent IsNot Nothing)
                    _i.Parent.Items.Remove(_i)
                Next
                HiddenItems.Clear()
                RestoreGroup(Root, _rootX, _known, _used)
                For Each _e In If(_x.Element("Hidden")?.Elements(), Enumerable.Empty(Of XElement))
                    Dim _i = RestoreItem(_e, _known, _used)
                    If _i IsNot Nothing AndAlso Not HiddenItems.Contains(_i) Then HiddenItems.Add(_i)
                Next
                For Each _i In _known.Values.Where(Function(i) Not _used.Contains(i) AndAlso i IsNot Root)
                    If OptionsSerialization.DiscardOldItems Then
                        If Not HiddenItems.Contains(_i) Then HiddenItems.Add(_i)
                    Else
                        Root.AddItem(_i)
                    End If
                Next
            Finally
                EndUpdate()
            End Try
        End Sub

        Private Sub RestoreGroup(group As LayoutGroup, x As XElement, known As Dictionary(Of String, BaseLayoutItem), used As HashSet(Of BaseLayoutItem))
            ApplyXml(group, x)
            used.Add(group)
            group.GroupBordersVisible = If(CType(x.Attribute("GroupBordersVisible"), Boolean?), group.GroupBordersVisible)
            For Each _e In x.Elements()
                Dim _i = RestoreItem(_e, known, used)
                If _i IsNot Nothing Then group.Items.Add(_i)
            Next
        End Sub

        Private Function RestoreItem(x As XElement, known As Dictionary(Of String, BaseLayoutItem), used As HashSet(Of BaseLayoutItem)) As BaseLayoutItem
            Dim _name = CStr(x.@Name)
            Dim _item As BaseLayoutItem = Nothing
            If Not known.TryGetValue(If(_name, ""), _item) OrElse used.Contains(_item) Then
                _item = Nothing
                Dim _typeName = CStr(x.@Type)
                Dim _type = FixedItemTypes.FirstOrDefault(Function(t) t.FullName = _typeName)
                If _type IsNot Nothing Then
                    _item = CType(Activator.CreateInstance(_type), BaseLayoutItem)
                    _item.Name = _name
                    _item.Owner = Me
                    ApplyXml(_item, x)
                    _item.ControlName = CStr(x.@ControlName)
                    Dim _fixed = TryCast(_item, IFixedLayoutControlItem)
                    If _fixed IsNot Nothing Then
                        _fixed.OnInitialize()
                        If TypeOf _item Is LayoutControlItem Then CType(_item, LayoutControlItem).Control = _fixed.OnCreateControl()
                    End If
                Else
                    _type = [GetType]().Assembly.GetType(_typeName)
                    If _type Is Nothing OrElse Not (GetType(LayoutGroup).IsAssignableFrom(_type) OrElse GetType(EmptySpaceItem).IsAssignableFrom(_type)) Then Return Nothing
                    _item = CType(Activator.CreateInstance(_type), BaseLayoutItem)
                    _item.Name = _name
                End If
            End If
            used.Add(_item)
            If TypeOf _item Is LayoutGroup Then
                RestoreGroup(CType(_item, LayoutGroup), x, known, used)
            Else
                ApplyXml(_item, x)
            End If
            Return _item
        End Function

        Private Sub ApplyXml(item As BaseLayoutItem, x As XElement)
            ' In this stub, Text and CustomizationFormText are always taken from the saved layout,
            ' because OptionsSerialization.RestoreLayoutItemText and
            ' RestoreLayoutItemCustomizationFormText are never read. In DevExpress those options
            ' decide whether saved captions replace the current ones.
            item.Text = CStr(x.@Text)
            item.TextVisible = CBool(If(x.@TextVisible, "True"))
            item.CustomizationFormText = CStr(x.@CustomizationFormText)
            item.Visibility = [Enum].Parse(GetType(LayoutVisibility), If(x.@Visibility, "Always"))
            Dim _b = If(x.@Bounds, "0,0,0,0").Split(","c).Select(Function(v) CInt(v)).ToArray()
            item.Bounds = Scaled(New Rectangle(_b(0), _b(1), _b(2), _b(3)), _scale)
            item.HasBounds = _b(2) > 0 OrElse _b(3) > 0
        End Sub
#End Region
    End Class

    Partial Public Class BaseLayoutItem
        ''' <summary>Where the item was last placed on the layout control.</summary>
        Friend ShownBounds As Rectangle
    End Class

End Namespace

Namespace DevExpress.XtraLayout.Customization

    ''' <summary>
    ''' Customization window of a LayoutControl: lists the items (hidden ones can be shown again, shown ones hidden), offers
    ''' the registered fixed item types to add, shows the selected item in a property grid (through its registered
    ''' wrapper) and has a buttons panel to save and load the layout.
    ''' </summary>
    Partial Public Class CustomizationForm
        Inherits Form

        Private ReadOnly _list As New ListBox With {.Dock = DockStyle.Fill, .IntegralHeight = False}
        Private ReadOnly _grid As New PropertyGrid With {.Dock = DockStyle.Bottom, .Height = 260, .HelpVisible = False}
        Private ReadOnly _add As New ComboBox With {.Dock = DockStyle.Top, .DropDownStyle = ComboBoxStyle.DropDownList}
        Private ReadOnly _toggle As New Button With {.Dock = DockStyle.Top, .Text = "Hide / show item"}
        Private ReadOnly _defaultPanel As New Controls.ButtonsPanel With {.Dock = DockStyle.Bottom}

        Public Sub New()
            Text = "Customization"
            Size = New Size(300, 560)
            FormBorderStyle = FormBorderStyle.SizableToolWindow
            ShowInTaskbar = False
            Controls.AddRange({_list, _toggle, _add, _grid, _defaultPanel})
            _list.BringToFront()
            AddHandler _list.SelectedIndexChanged, Sub() _grid.SelectedObject = If(_list.SelectedItem Is Nothing, Nothing, OwnerControl?.PropertyGridObject(CType(_list.SelectedItem, ItemEntry).Item))
            AddHandler _toggle.Click, Sub() ToggleSelected()
            AddHandler _add.SelectionChangeCommitted, Sub() AddFixedItem()
            AddHandler _grid.PropertyValueChanged, Sub() OwnerControl?.RefreshLayout()
        End Sub

        Public ReadOnly Property OwnerControl As LayoutControl

        Friend Sub Attach(owner As LayoutControl)
            _OwnerControl = owner
            _grid.Visible = owner.OptionsCustomizationForm.ShowPropertyGrid
            Dim _panels = FindPanels(Me).ToList()
            If _panels.Count > 1 Then Controls.Remove(_defaultPanel) : _panels.Remove(_defaultPanel)
            _panels.ForEach(Sub(p) p.OwnerControl = owner)
            _add.Items.Clear()
            _add.Items.Add("Add item...")
            For Each _t In owner.FixedItemTypes
                _add.Items.Add(New FixedTypeEntry(_t))
            Next
            _add.SelectedIndex = 0
            _add.Visible = owner.FixedItemTypes.Count > 0
            FillList()
        End Sub

        Private Shared Iterator Function FindPanels(parent As Control) As IEnumerable(Of Controls.ButtonsPanel)
            For Each _c As Control In parent.Controls
                If TypeOf _c Is Controls.ButtonsPanel Then Yield CType(_c, Controls.ButtonsPanel)
                For Each _p In FindPanels(_c)
                    Yield _p
                Next
            Next
        End Function

        Private Sub FillList()
            _list.Items.Clear()
            For Each _i In OwnerControl.AllItems().Where(Function(i) i IsNot OwnerControl.Root)
                _list.Items.Add(New ItemEntry(_i))
            Next
        End Sub

        Private Sub ToggleSelected()
            Dim _entry = TryCast(_list.SelectedItem, ItemEntry)
            If _entry Is Nothing Then Return
            If _entry.Item.Parent Is Nothing Then OwnerControl.Root.AddItem(_entry.Item) Else _entry.Item.HideToCustomization()
            FillList()
        End Sub

        Private Sub AddFixedItem()
            Dim _entry = TryCast(_add.SelectedItem, FixedTypeEntry)
            _add.SelectedIndex = 0
            If _entry Is Nothing Then Return
            OwnerControl.Root.AddItem(OwnerControl.CreateFixedItem(_entry.ItemType, "item" & Guid.NewGuid().ToString("N")))
            FillList()
        End Sub

        Protected Overrides Sub OnFormClosing(e As FormClosingEventArgs)
            If e.CloseReason = CloseReason.UserClosing Then e.Cancel = True : Hide()
            MyBase.OnFormClosing(e)
        End Sub

        Private Class ItemEntry
            Public ReadOnly Item As BaseLayoutItem
            Public Sub New(item As BaseLayoutItem)
                Me.Item = item
            End Sub
            Public Overrides Function ToString() As String
                Return If(Item.Parent Is Nothing, "(hidden) ", "") & Item.ToString()
            End Function
        End Class

        Private Class FixedTypeEntry
            Public ReadOnly ItemType As Type
            Public Sub New(itemType As Type)
                Me.ItemType = itemType
            End Sub
            Public Overrides Function ToString() As String
                Return ItemType.Name
            End Function
        End Class
    End Class

End Namespace

Namespace DevExpress.XtraLayout.Customization.Controls

    ''' <summary>Save / Load layout buttons of the customization form; by default they write and read a layout XML file.</summary>
    Partial Public Class ButtonsPanel
        Inherits FlowLayoutPanel

        Public Sub New()
            Height = 34
            Dim _save As New Button With {.Text = "Save layout...", .AutoSize = True}
            Dim _load As New Button With {.Text = "Load layout...", .AutoSize = True}
            AddHandler _save.Click, AddressOf OnSaveLayoutButtonClick
            AddHandler _load.Click, AddressOf OnLoadLayoutButtonClick
            Controls.AddRange({_load, _save})
        End Sub

        Public Property OwnerControl As LayoutControl

        Protected Overridable Sub OnSaveLayoutButtonClick(sender As Object, e As EventArgs)
            Using _dlg As New SaveFileDialog With {.Filter = "Layout (*.xml)|*.xml|All files|*.*"}
                If _dlg.ShowDialog() = DialogResult.OK Then OwnerControl?.SaveLayoutToXml(_dlg.FileName)
            End Using
        End Sub

        Protected Overridable Sub OnLoadLayoutButtonClick(sender As Object, e As EventArgs)
            Using _dlg As New OpenFileDialog With {.Filter = "Layout (*.xml)|*.xml|All files|*.*"}
                If _dlg.ShowDialog() = DialogResult.OK Then OwnerControl?.RestoreLayoutFromXml(_dlg.FileName)
            End Using
        End Sub
    End Class

End Namespace
