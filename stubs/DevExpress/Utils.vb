' Stand-in for DevExpress.Utils (appearance, tool tips, menus, images, flyout panel) and shared editor enums.
Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms

Namespace DevExpress.Utils
    Public Enum DefaultBoolean
        [True] = 0
        [False] = 1
        [Default] = 2
    End Enum

    Public Enum HorzAlignment
        [Default] = 0
        Near = 1
        Center = 2
        Far = 3
    End Enum

    Public Enum VertAlignment
        [Default] = 0
        Top = 1
        Center = 2
        Bottom = 3
    End Enum

    Public Enum WordWrap
        [Default] = 0
        NoWrap = 2
    End Enum

    Public Enum Trimming
        [Default] = 0
        None = 1
        EllipsisCharacter = 4
    End Enum

    Public Enum FormatType
        None = 0
        Numeric = 1
        DateTime = 2
        Custom = 3
    End Enum

    Public Enum Locations
        [Default] = 0
        Top = 1
        Bottom = 2
        Left = 3
        Right = 4
    End Enum

    Public Enum GroupElementLocation
        [Default] = 0
        BeforeText = 1
        AfterText = 2
    End Enum

    ''' <summary>How text is aligned and wrapped inside an appearance.</summary>
    Partial Public Class TextOptions
        Public Property HAlignment As HorzAlignment
        Public Property VAlignment As VertAlignment
        Public Property WordWrap As WordWrap
        Public Property Trimming As Trimming

        Public Sub Assign(source As TextOptions)
            If source Is Nothing Then Return
            HAlignment = source.HAlignment : VAlignment = source.VAlignment
            WordWrap = source.WordWrap : Trimming = source.Trimming
        End Sub

        ''' <summary>The StringFormat that draws text with these options.</summary>
        Public Function GetStringFormat() As StringFormat
            Dim sf As New StringFormat
            sf.Alignment = If(HAlignment = HorzAlignment.Center, StringAlignment.Center, If(HAlignment = HorzAlignment.Far, StringAlignment.Far, StringAlignment.Near))
            sf.LineAlignment = If(VAlignment = VertAlignment.Top, StringAlignment.Near, If(VAlignment = VertAlignment.Bottom, StringAlignment.Far, StringAlignment.Center))
            ' Trimming is not carried into the StringFormat here, so text drawn with it is never
            ' cut off with an ellipsis. DevExpress applies the Trimming setting to the format it
            ' builds.
            If WordWrap = WordWrap.NoWrap Then sf.FormatFlags = StringFormatFlags.NoWrap
            Return sf
        End Function
    End Class

    Partial Public Class AppearanceOptions
        Public Property UseBackColor As Boolean
        Public Property UseForeColor As Boolean
        Public Property UseFont As Boolean
        Public Property UseTextOptions As Boolean
        Public Property UseBorderColor As Boolean
        Public Property UseImage As Boolean
        Public Property HighPriority As Boolean
    End Class

    ''' <summary>Colours, font and text options of an element; setting a colour or font marks it as used.</summary>
    Partial Public Class AppearanceObject
        Private _backColor As Color = Color.Empty
        Private _backColor2 As Color = Color.Empty
        Private _foreColor As Color = Color.Empty
        Private _borderColor As Color = Color.Empty
        Private _font As Font
        Public Event Changed As EventHandler

        Public Sub New()
        End Sub

        Public ReadOnly Property Options As New AppearanceOptions
        Public ReadOnly Property TextOptions As New TextOptions
        Public Property Name As String
        Public Property Image As Image

        Public Property BackColor As Color
            Get
                Return _backColor
            End Get
            Set(value As Color)
                _backColor = value : Options.UseBackColor = Not value.IsEmpty : OnChanged()
            End Set
        End Property

        Public Property ForeColor As Color
            Get
                Return _foreColor
            End Get
            Set(value As Color)
                _foreColor = value : Options.UseForeColor = Not value.IsEmpty : OnChanged()
            End Set
        End Property

        Public Property BorderColor As Color
            Get
                Return _borderColor
            End Get
            Set(value As Color)
                _borderColor = value : Options.UseBorderColor = Not value.IsEmpty : OnChanged()
            End Set
        End Property

        Public Property Font As Font
            Get
                Return If(_font, Control.DefaultFont)
            End Get
            Set(value As Font)
                _font = value : Options.UseFont = value IsNot Nothing : OnChanged()
            End Set
        End Property

        Public Property HAlignment As HorzAlignment
            Get
                Return TextOptions.HAlignment
            End Get
            Set(value As HorzAlignment)
                TextOptions.HAlignment = value
            End Set
        End Property

        Protected Sub OnChanged()
            RaiseEvent Changed(Me, EventArgs.Empty)
        End Sub

        Public Overridable Sub Assign(source As AppearanceObject)
            If source Is Nothing Then Return
            _backColor = source._backColor : _backColor2 = source._backColor2 : _foreColor = source._foreColor
            _borderColor = source._borderColor : _font = source._font : Image = source.Image
            TextOptions.Assign(source.TextOptions)
            Options.UseBackColor = source.Options.UseBackColor : Options.UseForeColor = source.Options.UseForeColor
            Options.UseFont = source.Options.UseFont : Options.UseTextOptions = source.Options.UseTextOptions
            Options.UseBorderColor = source.Options.UseBorderColor
            OnChanged()
        End Sub

        ''' <summary>Takes the source's settings that this appearance does not set itself.</summary>
        Public Sub Combine(source As AppearanceObject)
            If source Is Nothing Then Return
            If Not Options.UseBackColor AndAlso source.Options.UseBackColor Then BackColor = source.BackColor
            If Not Options.UseForeColor AndAlso source.Options.UseForeColor Then ForeColor = source.ForeColor
            If Not Options.UseFont AndAlso source.Options.UseFont Then Font = source.Font
            If Image Is Nothing Then Image = source.Image
        End Sub

        Public Sub AssignInternal(source As AppearanceObject)
            Assign(source)
        End Sub

        Public Function GetFont() As Font
            Return Font
        End Function

        Public Function GetForeColor() As Color
            Return If(_foreColor.IsEmpty, SystemColors.ControlText, _foreColor)
        End Function

        Public Function GetBackColor() As Color
            Return If(_backColor.IsEmpty, SystemColors.Window, _backColor)
        End Function

        Public Sub DrawString(cache As Drawing.GraphicsCache, text As String, bounds As Rectangle)
            Using b As New SolidBrush(GetForeColor())
                cache.Graphics.DrawString(text, Font, b, bounds, TextOptions.GetStringFormat())
            End Using
        End Sub

        Public Sub FillRectangle(cache As Drawing.GraphicsCache, bounds As Rectangle)
            Using b As New SolidBrush(GetBackColor())
                cache.Graphics.FillRectangle(b, bounds)
            End Using
        End Sub

    End Class

    Partial Public Class SerializableAppearanceObject
        Inherits AppearanceObject
    End Class

    Partial Public Class AppearanceDefault
        Inherits AppearanceObject
        Public Shared ReadOnly Property Empty As New AppearanceDefault
    End Class

    Partial Public Class DXMouseEventArgs
        Inherits MouseEventArgs
        Public Sub New(buttons As MouseButtons, clicks As Integer, x As Integer, y As Integer, delta As Integer)
            MyBase.New(buttons, clicks, x, y, delta)
        End Sub
        Public Property Handled As Boolean
    End Class

    ''' <summary>Layout options of a control: which parts a saved layout carries.</summary>
    Partial Public Class OptionsLayoutBase
        Public Shared ReadOnly Property FullLayout As New OptionsLayoutBase
    End Class

    Partial Public Class OptionsLayoutGrid
        Inherits OptionsLayoutBase
        Public Property StoreAllOptions As Boolean
        Public Property StoreAppearance As Boolean
        Public Property StoreVisualOptions As Boolean = True
        Public ReadOnly Property Columns As New OptionsColumnLayout
    End Class

    Partial Public Class OptionsColumnLayout
        Public Property StoreAllOptions As Boolean
        Public Property StoreAppearance As Boolean
        Public Property StoreLayout As Boolean = True
        Public Property AddNewColumns As Boolean = True
    End Class

    Partial Public Class KeyShortcut
        Public Sub New(key As Keys)
            Me.Key = key
        End Sub
        Public ReadOnly Property Key As Keys
        Public Shared ReadOnly Property Empty As New KeyShortcut(Keys.None)
    End Class

    ' ---- tool tips ----
    Partial Public Class BaseToolTipItem
        Public Property Appearance As New AppearanceObject
        Public Property Text As String = String.Empty
        Public Property AllowHtmlText As DefaultBoolean = DefaultBoolean.Default
        Public Property Image As Image
        Public Property MaxWidth As Integer
        Public Property Font As Font
        Public Property Icon As Icon
        Public Property ImageToTextDistance As Integer
    End Class

    Partial Public Class ToolTipItem
        Inherits BaseToolTipItem
    End Class

    Partial Public Class ToolTipTitleItem
        Inherits ToolTipItem
    End Class

    Partial Public Class ToolTipSeparatorItem
        Inherits BaseToolTipItem
    End Class

    Partial Public Class ToolTipItemCollection
        Inherits List(Of BaseToolTipItem)
    End Class

    ''' <summary>A tool tip of several items; its text is the items' text joined by line breaks.</summary>
    Partial Public Class SuperToolTip
        Public ReadOnly Property Items As New ToolTipItemCollection
        Public Property AllowHtmlText As DefaultBoolean = DefaultBoolean.Default
        Public Property MaxWidth As Integer
        Public Property Padding As Padding

        Public ReadOnly Property IsEmpty As Boolean
            Get
                Return Items.Count = 0
            End Get
        End Property

        Public Sub Assign(source As SuperToolTip)
            Items.Clear()
            If source Is Nothing Then Return
            Items.AddRange(source.Items)
            AllowHtmlText = source.AllowHtmlText
            MaxWidth = source.MaxWidth
        End Sub

        Public Function ToolTipText() As String
            Return String.Join(Environment.NewLine, Items.Where(Function(i) Not TypeOf i Is ToolTipSeparatorItem).Select(Function(i) i.Text))
        End Function

    End Class

    Partial Public Class HyperlinkClickEventArgs
        Inherits EventArgs
        Public Property Link As String
        Public Property Text As String
    End Class

    Public Delegate Sub HyperlinkClickEventHandler(sender As Object, e As HyperlinkClickEventArgs)

    ''' <summary>Shows tool tips; the default one is shared by all controls.</summary>
    Partial Public Class ToolTipController
        Inherits Component
        Private Shared _default As ToolTipController
        Private ReadOnly _tip As New ToolTip

        Public Shared ReadOnly Property DefaultController As ToolTipController
            Get
                If _default Is Nothing Then _default = New ToolTipController
                Return _default
            End Get
        End Property

        Public Property ActiveObject As Object
        Public Property AllowHtmlText As Boolean
        Public ReadOnly Property Appearance As New AppearanceObject
        Public Event HyperlinkClick As HyperlinkClickEventHandler

    End Class

    ' ---- images ----
    ''' <summary>A list of images addressed by index or name.</summary>
    Partial Public Class ImageCollection
        Inherits Component
        Implements ISupportInitialize
        Private ReadOnly _list As New ImageList With {.ColorDepth = ColorDepth.Depth32Bit}

        Public Sub New()
        End Sub
        ''' <summary>
        ''' The container is ignored here, so the collection is not added to it and is not disposed
        ''' with it. A component built with a container normally adds itself to that container.
        ''' </summary>
        Public Sub New(container As IContainer)
        End Sub
        Public Sub New(useDefault As Boolean)
        End Sub

        Public Property ImageSize As Size
            Get
                Return _list.ImageSize
            End Get
            Set(value As Size)
                _list.ImageSize = value
            End Set
        End Property

        ''' <summary>
        ''' Setting ImageStream loads no images here. In DevExpress the designer-written stream
        ''' holds the collection's images, so with this stub those images are missing from Images
        ''' and ToImageList.
        ''' </summary>
        Public Property ImageStream As Object
        Public ReadOnly Property Images As New ImageCollectionImages(Me)

        Public Sub AddImage(img As Image)
            _list.Images.Add(img)
        End Sub
        Public Sub AddImage(img As Image, name As String)
            _list.Images.Add(name, img)
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

        Public Function ToImageList() As ImageList
            Return _list
        End Function
    End Class

    ''' <summary>The images of an image collection; naming an image that is not there (its stream left out) does nothing.</summary>
    Partial Public Class ImageCollectionImages
        Private ReadOnly _owner As ImageCollection
        Friend Sub New(owner As ImageCollection)
            _owner = owner
        End Sub
        Public ReadOnly Property Count As Integer
            Get
                Return _owner.ToImageList().Images.Count
            End Get
        End Property
        Default Public ReadOnly Property Item(index As Integer) As Image
            Get
                Return _owner.ToImageList().Images(index)
            End Get
        End Property
        Public Sub SetKeyName(index As Integer, name As String)
            If index < Count Then _owner.ToImageList().Images.SetKeyName(index, name)
        End Sub
    End Class

    Partial Public Class ImageCollectionStreamer
    End Class

    ' ---- flyout panel ----
    Partial Public Class FlyoutPanelEventArgs
        Inherits EventArgs
    End Class

    Public Delegate Sub FlyoutPanelEventHandler(sender As Object, e As FlyoutPanelEventArgs)

    Partial Public Class FlyoutPanelOptions
        Public Property AnchorType As Win.PopupToolWindowAnchor
        Public Property AnimationType As Win.PopupToolWindowAnimation
        Public Property CloseOnOuterClick As Boolean
        Public Property Location As Point
    End Class

    Partial Public Class ToolFormObjectInfo
        Public Property Form As Form
    End Class

    ''' <summary>A panel that shows itself in a borderless tool window beside or over its owner, within the owner's
    ''' bounds on the screen; a click outside the window closes it when Options.CloseOnOuterClick is set.</summary>
    Partial Public Class FlyoutPanel
        Inherits Panel
        Implements IMessageFilter
        Private _window As Form

        Public Property OwnerControl As Control
        Public ReadOnly Property Options As New FlyoutPanelOptions
        Public ReadOnly Property Appearance As New AppearanceObject
        Public Event Shown As FlyoutPanelEventHandler
        Public Event Showing As FlyoutPanelEventHandler
        Public Event Hidden As FlyoutPanelEventHandler

        Public ReadOnly Property IsPopupOpen As Boolean
            Get
                Return _window IsNot Nothing AndAlso _window.Visible
            End Get
        End Property

        ''' <summary>Opens the panel in its tool window, placed by Options.AnchorType relative to the owner.</summary>
        Public Sub ShowPopup()
            If IsPopupOpen Then Return
            RaiseEvent Showing(Me, New FlyoutPanelEventArgs)
            _window = New Form With {.FormBorderStyle = FormBorderStyle.None, .ShowInTaskbar = False, .StartPosition = FormStartPosition.Manual, .Size = Size}
            Dim owner = If(OwnerControl, Parent)
            Dim ownerForm = owner?.FindForm()
            If ownerForm IsNot Nothing Then _window.Owner = ownerForm
            Dim bounds = If(owner IsNot Nothing, owner.RectangleToScreen(owner.ClientRectangle), Screen.PrimaryScreen.WorkingArea)
            bounds.Intersect(Screen.FromRectangle(bounds).WorkingArea)
            _window.Size = New Size(Math.Min(Width, bounds.Width), Math.Min(Height, bounds.Height))
            Select Case Options.AnchorType
                Case Win.PopupToolWindowAnchor.Right
                    _window.Location = New Point(bounds.Right - _window.Width, bounds.Top)
                    _window.Height = bounds.Height
                Case Win.PopupToolWindowAnchor.Left
                    _window.Location = bounds.Location
                    _window.Height = bounds.Height
                Case Win.PopupToolWindowAnchor.Manual
                    _window.Location = Options.Location
                ' Every anchor except Right, Left and Manual centres the window on the owner's
                ' visible bounds here, including the corner, Top and Bottom anchors. DevExpress
                ' places those at the matching side or corner of the owner.
                Case Else
                    _window.Location = New Point(bounds.Left + (bounds.Width - _window.Width) \ 2, bounds.Top + (bounds.Height - _window.Height) \ 2)
            End Select
            Dim oldParent = Parent
            Visible = True
            Dock = DockStyle.Fill
            _window.Controls.Add(Me)
            AddHandler _window.Deactivate, Sub() If Options.CloseOnOuterClick Then HidePopup()
            ' Without a window manager no window is deactivated by a click: the click itself is watched.
            Application.AddMessageFilter(Me)
            _window.Show(ownerForm)
            RaiseEvent Shown(Me, New FlyoutPanelEventArgs)
        End Sub

        Public Sub HidePopup()
            HidePopup(False)
        End Sub

        ''' <summary>
        ''' Both immediate and Options.AnimationType are ignored here, and the window always closes
        ''' at once. DevExpress can animate the hide unless immediate is set.
        ''' </summary>
        Public Sub HidePopup(immediate As Boolean)
            If _window Is Nothing Then Return
            Dim w = _window
            _window = Nothing
            Application.RemoveMessageFilter(Me)
            w.Controls.Remove(Me)
            w.Close()
            RaiseEvent Hidden(Me, New FlyoutPanelEventArgs)
        End Sub

        Public Function GetCurrentObjectInfo() As ToolFormObjectInfo
            Return New ToolFormObjectInfo With {.Form = _window}
        End Function

        ''' <summary>A mouse button pressed on another window than the flyout's, or a modal dialog's, closes it.</summary>
        Private Function PreFilterMessage(ByRef m As Message) As Boolean Implements IMessageFilter.PreFilterMessage
            Select Case m.Msg
                Case &H201, &H204, &H207, &HA1, &HA4
                    Dim form = Control.FromHandle(m.HWnd)?.FindForm()
                    If Options.CloseOnOuterClick AndAlso form IsNot Nothing AndAlso form IsNot _window AndAlso Not form.Modal Then
                        BeginInvoke(New MethodInvoker(AddressOf HidePopup))
                    End If
            End Select
            Return False
        End Function
    End Class

End Namespace

Namespace DevExpress.Utils.Win
    Public Enum PopupToolWindowAnchor
        TopLeft = 0
        TopRight = 1
        BottomLeft = 2
        BottomRight = 3
        Top = 4
        Bottom = 5
        Left = 6
        Right = 7
        Center = 8
        Manual = 9
    End Enum

    Public Enum PopupToolWindowAnimation
        Slide = 0
        Fade = 1
    End Enum

    Public Interface IPopupControl
        ReadOnly Property PopupWindow As Control
        Function AllowMouseClick(control As Control, mousePosition As Point) As Boolean
        Sub ClosePopup()
    End Interface
End Namespace

Namespace DevExpress.Utils.Drawing
    Public Enum ImageLayoutMode
        [Default] = 0
        MiddleCenter = 1
        ZoomInside = 3
        ZoomOutside = 4
        TopLeft = 8
    End Enum

    ''' <summary>Wraps the Graphics that custom-draw handlers paint on.</summary>
    Partial Public Class GraphicsCache
        Implements IDisposable
        Public Sub New(g As Graphics)
            Graphics = g
        End Sub
        Public Sub New(e As PaintEventArgs)
            Graphics = e.Graphics
        End Sub
        Public ReadOnly Property Graphics As Graphics
        Public Sub FillRectangle(brush As Brush, r As Rectangle)
            Graphics.FillRectangle(brush, r)
        End Sub
        Public Sub FillRectangle(c As Color, r As Rectangle)
            Using b As New SolidBrush(c)
                Graphics.FillRectangle(b, r)
            End Using
        End Sub
        Public Sub DrawString(s As String, f As Font, b As Brush, r As Rectangle, sf As StringFormat)
            Graphics.DrawString(s, f, b, r, sf)
        End Sub
        Public Sub DrawImage(img As Image, r As Rectangle)
            Graphics.DrawImage(img, r)
        End Sub
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

End Namespace

Namespace DevExpress.Utils.Menu
    Public Enum MenuViewType
        Menu = 0
        Toolbar = 1
    End Enum

    Public Interface IDXMenuManager
    End Interface

    Public Interface IDXDropDownControl
        Sub Show(manager As IDXMenuManager, control As Control, pos As Point)
        Sub Hide()
        ReadOnly Property Visible As Boolean
    End Interface

    ''' <summary>A menu item: caption, image, tag and a Click handler.</summary>
    Partial Public Class DXMenuItem
        Public Sub New()
        End Sub
        Public Sub New(caption As String)
            Me.Caption = caption
        End Sub
        Public Sub New(caption As String, click As EventHandler)
            Me.Caption = caption
            If click IsNot Nothing Then AddHandler Me.Click, click
        End Sub
        Public Sub New(caption As String, click As EventHandler, image As Image)
            Me.New(caption, click)
            Me.Image = image
        End Sub
        ''' <summary>
        ''' largeImage is dropped here, while DevExpress keeps it as the item's large image.
        ''' </summary>
        Public Sub New(caption As String, click As EventHandler, image As Image, largeImage As Image)
            Me.New(caption, click, image)
        End Sub

        Public Property Caption As String
        Public Property Image As Image
        Public Property Tag As Object
        Public Property Enabled As Boolean = True
        Public Property Visible As Boolean = True
        Public Property BeginGroup As Boolean
        Public Property Shortcut As Shortcut
        Public Property SuperTip As SuperToolTip
        Public ReadOnly Property Appearance As New AppearanceObject
        Public ReadOnly Property ImageOptions As New MenuImageOptions
        Public Property Collection As DXMenuItemCollection
        Public Event Click As EventHandler

        Public Sub GenerateClickEvent()
            OnClick()
        End Sub

        Protected Overridable Sub OnClick()
            RaiseEvent Click(Me, EventArgs.Empty)
        End Sub

        ''' <summary>A WinForms item that shows this menu item and raises its Click.</summary>
        Public Overridable Function ToToolStripItem() As ToolStripItem
            Dim ti As New ToolStripMenuItem(Caption, If(Image, ImageOptions.Image)) With {.Enabled = Enabled, .Visible = Visible, .Tag = Me}
            AddHandler ti.Click, Sub() OnClick()
            Return ti
        End Function
    End Class

    Partial Public Class MenuImageOptions
        Public Property Image As Image
    End Class

    Partial Public Class DXMenuItemCollection
        Inherits System.Collections.ObjectModel.Collection(Of DXMenuItem)
        Protected Overrides Sub InsertItem(index As Integer, item As DXMenuItem)
            item.Collection = Me
            MyBase.InsertItem(index, item)
        End Sub
    End Class

    Partial Public Class DXSubMenuItem
        Inherits DXMenuItem
        Public Sub New()
        End Sub
        Public Sub New(caption As String)
            MyBase.New(caption)
        End Sub
        Public Sub New(caption As String, click As EventHandler)
            MyBase.New(caption, click)
        End Sub
        Public ReadOnly Property Items As New DXMenuItemCollection
        Public Overrides Function ToToolStripItem() As ToolStripItem
            Dim ti As New ToolStripMenuItem(Caption, Image) With {.Enabled = Enabled, .Visible = Visible, .Tag = Me}
            For Each i In Items
                If i.BeginGroup AndAlso ti.DropDownItems.Count > 0 Then ti.DropDownItems.Add(New ToolStripSeparator)
                If i.Visible Then ti.DropDownItems.Add(i.ToToolStripItem())
            Next
            Return ti
        End Function
    End Class

    ''' <summary>A popup menu shown as a WinForms context menu.</summary>
    Partial Public Class DXPopupMenu
        Inherits DXSubMenuItem
        Public Sub New()
        End Sub
        Public Sub New(click As EventHandler)
            MyBase.New("", click)
        End Sub
        Public Property MenuViewType As MenuViewType

        Public Sub Show(manager As IDXMenuManager, ctrl As Control, pos As Point)
            ShowPopup(ctrl, pos)
        End Sub

        Public Sub ShowPopup(ctrl As Control, pos As Point)
            Dim cm As New ContextMenuStrip
            For Each i In Items
                If i.BeginGroup AndAlso cm.Items.Count > 0 Then cm.Items.Add(New ToolStripSeparator)
                If i.Visible Then cm.Items.Add(i.ToToolStripItem())
            Next
            cm.Show(ctrl, pos)
        End Sub
    End Class

    Partial Public Class SkinMenuManager
        Implements IDXMenuManager
        Public Sub New(lookAndFeel As Object)
        End Sub
    End Class

End Namespace

Namespace DevExpress.Utils.Helpers
    Partial Public Class FileSystemHelper
        Public Shared Function IsDirExists(path As String) As Boolean
            Return IO.Directory.Exists(path)
        End Function
    End Class
End Namespace

Namespace DevExpress.Images
    ''' <summary>Stock icons by name ("images/&lt;group&gt;/&lt;name&gt;_16x16.png"); here a plain square with the name's initial.</summary>
    Partial Public Class ImageResourceCache
        Public Shared ReadOnly Property [Default] As New ImageResourceCache
        Private ReadOnly _cache As New Dictionary(Of String, Image)(StringComparer.OrdinalIgnoreCase)

        Public Function GetImage(name As String) As Image
            If String.IsNullOrEmpty(name) Then Return Nothing
            Dim img As Image = Nothing
            If _cache.TryGetValue(name, img) Then Return img
            ' Any non-empty name gets a generated image here, even a name that matches no stock
            ' icon. DevExpress returns null for a name it has no resource for.
            Dim size = If(name.Contains("32x32"), 32, 16)
            Dim bmp As New Bitmap(size, size)
            Dim leaf = IO.Path.GetFileNameWithoutExtension(name)
            Using g = Graphics.FromImage(bmp)
                g.Clear(If(name.StartsWith("grayscale", StringComparison.OrdinalIgnoreCase), Color.Gray, Color.SteelBlue))
                Using f As New Font(FontFamily.GenericSansSerif, size / 2.0F, FontStyle.Bold, GraphicsUnit.Pixel)
                    g.DrawString(If(leaf.Length > 0, leaf.Substring(0, 1).ToUpper(), "?"), f, Brushes.White, 1, 1)
                End Using
            End Using
            _cache(name) = bmp
            Return bmp
        End Function

    End Class
End Namespace

Namespace DevExpress.XtraEditors.Controls
    Public Enum BorderStyles
        [Default] = 0
        NoBorder = 1
        Simple = 2
        UltraFlat = 5
    End Enum
End Namespace

Namespace DevExpress.Utils
    ''' <summary>The current skin's system colours (here the Windows system colours).</summary>
    Partial Public NotInheritable Class DXSystemColors
        Private Sub New()
        End Sub
        Public Shared ReadOnly Property Control As Color = SystemColors.Control
        Public Shared ReadOnly Property ControlLight As Color = SystemColors.ControlLight
        Public Shared ReadOnly Property ControlText As Color = SystemColors.ControlText
        Public Shared ReadOnly Property Window As Color = SystemColors.Window
        Public Shared ReadOnly Property Highlight As Color = SystemColors.Highlight
        Public Shared ReadOnly Property HighlightText As Color = SystemColors.HighlightText
        Public Shared ReadOnly Property Info As Color = SystemColors.Info
        Public Shared ReadOnly Property InfoText As Color = SystemColors.InfoText
    End Class
End Namespace
