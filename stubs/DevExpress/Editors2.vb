' Stand-in for DevExpress.XtraEditors tile control, range control, image slider and sparkline editor: tiles are
' buttons in groups raising ItemClick; a range control keeps a selected range over its client's values.
Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms
Imports DevExpress.Utils

Namespace DevExpress.XtraEditors
    Public Enum TileItemSize
        [Default] = 0
        Small = 1
        Medium = 2
        Wide = 3
        Large = 4
    End Enum

    Public Enum TileItemContentAlignment
        [Default] = 0
        TopLeft = 1
        TopCenter = 2
        TopRight = 3
        MiddleLeft = 4
        MiddleCenter = 5
        MiddleRight = 6
        BottomLeft = 7
        BottomRight = 9
        Manual = 10
    End Enum

    Public Enum TileItemImageScaleMode
        [Default] = 0
        ZoomInside = 5
        ZoomOutside = 6
    End Enum

    Public Enum TileItemContentAnimationType
        [Default] = 0
        Fade = 1
        None = 8
    End Enum

    Public Enum TileControlScrollMode
        [Default] = 0
        None = 1
        ScrollBar = 3
    End Enum

    Public Enum TileItemContentShowMode
        [Default] = 0
        Always = 1
        Never = 3
    End Enum

    Public Enum TileItemCheckMode
        None = 0
        [Single] = 1
    End Enum

    Partial Public Class TileItemAppearances
        Public ReadOnly Property Normal As New AppearanceObject
        Public ReadOnly Property Hovered As New AppearanceObject
        Public ReadOnly Property Selected As New AppearanceObject
        Public ReadOnly Property Pressed As New AppearanceObject
    End Class

    ''' <summary>A text/image line of a tile.</summary>
    Partial Public Class TileItemElement
        Public Property Text As String = String.Empty
        Public Property Image As Image
        Public Property TextAlignment As TileItemContentAlignment
        Public Property ImageAlignment As TileItemContentAlignment
        Public Property ImageSize As Size
        Public Property TextLocation As Point
        Public Property ImageLocation As Point
        Public Property MaxWidth As Integer
        Public Property Width As Integer
        Public Property Height As Integer
        Public ReadOnly Property Appearance As New TileItemAppearances
    End Class

    Partial Public Class TileItemElementCollection
        Inherits System.Collections.ObjectModel.Collection(Of TileItemElement)
        Public Sub AddRange(items As TileItemElement())
            For Each i In items
                Add(i)
            Next
        End Sub
    End Class

    Partial Public Class TileItemFrame
        Public ReadOnly Property Elements As New TileItemElementCollection
        Public Property AnimateText As Boolean = True
        Public Property AnimateImage As Boolean = True
        Public Property AnimateBackgroundImage As Boolean = True
        Public Property Image As Image
        Public Property Interval As Integer = 3000
        Public Property Animation As TileItemContentAnimationType
        Public Property Tag As Object
        Public Property BackgroundImage As Image
        Public ReadOnly Property Appearance As New AppearanceObject
    End Class

    Partial Public Class TileItemFrameCollection
        Inherits System.Collections.ObjectModel.Collection(Of TileItemFrame)
    End Class

    Partial Public Class TileItemEventArgs
        Inherits EventArgs
        Public Sub New(item As TileItem)
            Me.Item = item
        End Sub
        Public ReadOnly Property Item As TileItem
    End Class

    Public Delegate Sub TileItemClickEventHandler(sender As Object, e As TileItemEventArgs)

    ''' <summary>A tile: elements (texts/images), size, colours, frames; a click raises ItemClick on it and its control.</summary>
    Partial Public Class TileItem
        Inherits Component
        Public Property Id As Integer
        Public Property Name As String
        Public Property Text As String
            Get
                Return If(Elements.Count > 0, Elements(0).Text, String.Empty)
            End Get
            Set(value As String)
                If Elements.Count = 0 Then Elements.Add(New TileItemElement)
                Elements(0).Text = value
            End Set
        End Property
        Public Property Tag As Object
        Public Property Visible As Boolean = True
        Public Property Enabled As Boolean = True
        Public Property Checked As Boolean
        Public Property ItemSize As TileItemSize
        Public Property Image As Image
        Public Property BackgroundImage As Image
        Public Property BackgroundImageAlignment As TileItemContentAlignment
        Public Property BackgroundImageScaleMode As TileItemImageScaleMode
        Public Property ImageAlignment As TileItemContentAlignment
        Public Property TextAlignment As TileItemContentAlignment
        Public Property SuperTip As SuperToolTip
        Public Property RowCount As Integer = 1
        Public Property Group As TileGroup
        Public ReadOnly Property Elements As New TileItemElementCollection
        Public ReadOnly Property Frames As New TileItemFrameCollection
        Public ReadOnly Property AppearanceItem As New TileItemAppearances
        Public ReadOnly Property Control As TileControl
            Get
                Return Group?.Control
            End Get
        End Property
        Public Event ItemClick As TileItemClickEventHandler
        Public Event ItemDoubleClick As TileItemClickEventHandler
        Public Event CheckedChanged As TileItemClickEventHandler

        Public Sub PerformItemClick()
            RaiseEvent ItemClick(Me, New TileItemEventArgs(Me))
            Control?.RaiseItemClick(Me)
        End Sub

        Friend Sub PerformDoubleClick()
            RaiseEvent ItemDoubleClick(Me, New TileItemEventArgs(Me))
            Control?.RaiseItemDoubleClick(Me)
        End Sub

    End Class

    Partial Public Class TileItemCollection
        Inherits System.Collections.ObjectModel.Collection(Of TileItem)
        Private ReadOnly _group As TileGroup
        Public Sub New(group As TileGroup)
            _group = group
        End Sub
        Protected Overrides Sub InsertItem(index As Integer, item As TileItem)
            item.Group = _group
            MyBase.InsertItem(index, item)
            _group?.Control?.RebuildTiles()
        End Sub
        Protected Overrides Sub RemoveItem(index As Integer)
            MyBase.RemoveItem(index)
            _group?.Control?.RebuildTiles()
        End Sub
        Public Sub AddRange(items As TileItem())
            For Each i In items
                Add(i)
            Next
        End Sub
    End Class

    Partial Public Class TileGroup
        Inherits Component
        Public Sub New()
            Items = New TileItemCollection(Me)
        End Sub
        Public Property Name As String
        Public Property Text As String
        Public Property Tag As Object
        Public Property Visible As Boolean = True
        Public Property Control As TileControl
        Public ReadOnly Property Items As TileItemCollection
    End Class

    Partial Public Class TileGroupCollection
        Inherits System.Collections.ObjectModel.Collection(Of TileGroup)
        Private ReadOnly _control As TileControl
        Public Sub New(control As TileControl)
            _control = control
        End Sub
        Protected Overrides Sub InsertItem(index As Integer, item As TileGroup)
            item.Control = _control
            MyBase.InsertItem(index, item)
            _control.RebuildTiles()
        End Sub
        Protected Overrides Sub RemoveItem(index As Integer)
            MyBase.RemoveItem(index)
            _control.RebuildTiles()
        End Sub
        Protected Overrides Sub ClearItems()
            MyBase.ClearItems()
            _control.RebuildTiles()
        End Sub
        Public Sub AddRange(groups As TileGroup())
            For Each g In groups
                Add(g)
            Next
        End Sub
    End Class

    ''' <summary>Groups of tiles shown as buttons in a flow panel; raises ItemClick / ItemDoubleClick / SelectedItemChanged.</summary>
    Partial Public Class TileControl
        Inherits Control
        Implements ISupportInitialize
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
            RebuildTiles()
        End Sub
        Private ReadOnly _panel As New FlowLayoutPanel With {.Dock = DockStyle.Fill, .AutoScroll = True}
        Private _selected As TileItem

        Public Sub New()
            Groups = New TileGroupCollection(Me)
            Controls.Add(_panel)
        End Sub

        Public ReadOnly Property Groups As TileGroupCollection
        Public ReadOnly Property AppearanceItem As New TileItemAppearances
        Public ReadOnly Property LookAndFeel As New LookAndFeel.UserLookAndFeel(Me)
        Public Property ItemSize As Integer = 120
        Public Property MaxId As Integer
        Public Property Orientation As Orientation
        Public Property DragSize As Size
        Public Property AllowSelectedItem As Boolean
        Public Property ShowText As Boolean
        Public Property ShowGroupText As Boolean
        Public Property ColumnCount As Integer
        Public Property RowCount As Integer
        Public Property IndentBetweenGroups As Integer
        Public Property IndentBetweenItems As Integer
        Public Property ScrollMode As TileControlScrollMode
        Public Property ItemTextShowMode As TileItemContentShowMode
        Public Property ItemCheckMode As TileItemCheckMode
        Public Property HorizontalContentAlignment As HorzAlignment
        Public Property VerticalContentAlignment As VertAlignment
        Public Property BorderStyle As XtraEditors.Controls.BorderStyles
        Public Property Position As Integer
        Public Event ItemClick As TileItemClickEventHandler
        Public Event ItemDoubleClick As TileItemClickEventHandler
        Public Event ItemCheckedChanged As TileItemClickEventHandler
        Public Event SelectedItemChanged As TileItemClickEventHandler

        Public Property SelectedItem As TileItem
            Get
                Return _selected
            End Get
            Set(value As TileItem)
                _selected = value
                RaiseEvent SelectedItemChanged(Me, New TileItemEventArgs(value))
            End Set
        End Property

        Friend Sub RaiseItemClick(item As TileItem)
            If AllowSelectedItem Then SelectedItem = item
            If ItemCheckMode <> TileItemCheckMode.None Then
                item.Checked = Not item.Checked
                RaiseEvent ItemCheckedChanged(Me, New TileItemEventArgs(item))
            End If
            RaiseEvent ItemClick(Me, New TileItemEventArgs(item))
        End Sub

        Friend Sub RaiseItemDoubleClick(item As TileItem)
            RaiseEvent ItemDoubleClick(Me, New TileItemEventArgs(item))
        End Sub

        ''' <summary>
        ''' BeginUpdate does nothing in this stub, so every change to Groups or Items before
        ''' EndUpdate still rebuilds the tiles at once; in DevExpress, BeginUpdate holds back layout
        ''' and repainting until the matching EndUpdate.
        ''' </summary>
        Public Sub BeginUpdate()
        End Sub
        Public Sub EndUpdate()
            RebuildTiles()
        End Sub

        Public Overrides Sub Refresh()
            RebuildTiles()
            MyBase.Refresh()
        End Sub

        ''' <summary>One button per visible tile: its first element's text and image, its normal back colour.</summary>
        Friend Sub RebuildTiles()
            ' Each visible tile becomes a WinForms Button in a FlowLayoutPanel, rebuilt from
            ' nothing on every change, whereas the DevExpress TileControl draws its tiles itself.
            ' Only ItemSize sets the size here: with ItemSize 120, Small gives 60x60, Wide 240x120
            ' and Large 240x240, with a 40-pixel floor. Frames and their animation, content
            ' alignments, hovered and selected appearances, SuperTip and the scroll settings are
            ' ignored.
            _panel.Controls.Clear()
            For Each g In Groups.Where(Function(x) x.Visible)
                For Each t In g.Items.Where(Function(x) x.Visible)
                    Dim tile = t
                    Dim w = If(t.ItemSize = TileItemSize.Small, ItemSize \ 2, If(t.ItemSize = TileItemSize.Wide OrElse t.ItemSize = TileItemSize.Large, ItemSize * 2, ItemSize))
                    Dim h = If(t.ItemSize = TileItemSize.Small, ItemSize \ 2, If(t.ItemSize = TileItemSize.Large, ItemSize * 2, ItemSize))
                    Dim b As New Button With {.Size = New Size(Math.Max(40, w), Math.Max(40, h)), .Text = String.Join(Environment.NewLine, t.Elements.Select(Function(e) e.Text).Where(Function(s) s <> "")),
                        .Image = If(t.Elements.FirstOrDefault(Function(e) e.Image IsNot Nothing)?.Image, t.Image), .TextImageRelation = TextImageRelation.ImageAboveText,
                        .BackColor = If(t.AppearanceItem.Normal.BackColor.IsEmpty, If(AppearanceItem.Normal.BackColor.IsEmpty, Color.SteelBlue, AppearanceItem.Normal.BackColor), t.AppearanceItem.Normal.BackColor),
                        .ForeColor = If(t.AppearanceItem.Normal.ForeColor.IsEmpty, Color.White, t.AppearanceItem.Normal.ForeColor), .FlatStyle = FlatStyle.Flat,
                        .Enabled = t.Enabled, .BackgroundImage = t.BackgroundImage, .BackgroundImageLayout = ImageLayout.Zoom, .Tag = t}
                    AddHandler b.Click, Sub() tile.PerformItemClick()
                    AddHandler b.DoubleClick, Sub() tile.PerformDoubleClick()
                    _panel.Controls.Add(b)
                Next
            Next
        End Sub
    End Class

    ' ---- range control ----
    Partial Public Class RangeControlRange
        Public Sub New()
        End Sub
        Public Sub New(min As Object, max As Object)
            Minimum = min : Maximum = max
        End Sub
        Public Property Minimum As Object
        Public Property Maximum As Object
        Public Property Owner As Object
    End Class

    Partial Public Class RangeControlRangeEventArgs
        Inherits EventArgs
        Public Property Range As RangeControlRange
        Public Property Sender As Object
    End Class

    Public Delegate Sub RangeChangedEventHandler(sender As Object, e As RangeControlRangeEventArgs)

    Partial Public Class RangeControlClientRangeEventArgs
        Inherits EventArgs
        Public Property Range As RangeControlRange
    End Class

    Public Delegate Sub ClientRangeChangedEventHandler(sender As Object, e As RangeControlClientRangeEventArgs)

    Partial Public Class RangeControlHitInfo
        Public Property HitPoint As Point
    End Class

    Partial Public Class NormalizedRangeInfo
        Public Property Range As RangeControlRange = New RangeControlRange(0.0, 1.0)
        Public Property Type As Integer
    End Class

    Partial Public Class RulerInfoArgs
        Public Property MinValue As Object
        Public Property MaxValue As Object
        Public Property RulerDelta As Object
    End Class

    Partial Public Class RangeControlPaintEventArgs
        Inherits EventArgs
        Public Property Graphics As Graphics
        Public Property Cache As Utils.Drawing.GraphicsCache
        Public Property ContentBounds As Rectangle
        Public Property RangeControl As IRangeControl
        Public Property Handled As Boolean
        Public Property ActualRangeMinimum As Double
        Public Property ActualRangeMaximum As Double
        Public Function CalcX(normalizedValue As Double) As Integer
            Return ContentBounds.X + CInt(normalizedValue * ContentBounds.Width)
        End Function
    End Class

    Public Interface IRangeControl
        ReadOnly Property SelectedRange As RangeControlRange
        Sub Invalidate()
        Sub OnRangeMinimumChanged(range As Object)
        Sub OnRangeMaximumChanged(range As Object)
        Function CalcX(normalizedValue As Double) As Integer
    End Interface

    ''' <summary>What a range control asks of the data it shows.</summary>
    Public Interface IRangeControlClient
        Function IsValidType(type As Type) As Boolean
        Sub UpdateHotInfo(hitInfo As RangeControlHitInfo)
        Sub UpdatePressedInfo(hitInfo As RangeControlHitInfo)
        Sub OnClick(hitInfo As RangeControlHitInfo)
        ReadOnly Property IsValid As Boolean
        ReadOnly Property InvalidText As String
        Function GetOptions() As Object
        Event RangeChanged As ClientRangeChangedEventHandler
        Sub OnRangeChanged(rangeMinimum As Object, rangeMaximum As Object)
        Function SupportOrientation(orientation As Orientation) As Boolean
        Function DrawRuler(e As RangeControlPaintEventArgs) As Boolean
        ReadOnly Property IsCustomRuler As Boolean
        Function RulerToString(index As Integer) As String
        Function GetRuler(e As RulerInfoArgs) As List(Of Object)
        ReadOnly Property RulerDelta As Object
        ReadOnly Property NormalizedRulerDelta As Double
        Function GetValue(normalizedValue As Double) As Object
        Function GetNormalizedValue(value As Object) As Double
        Function ValueToString(normalizedValue As Double) As String
        Sub DrawContent(e As RangeControlPaintEventArgs)
        ReadOnly Property RangeBoxTopIndent As Integer
        ReadOnly Property RangeBoxBottomIndent As Integer
        Sub ValidateRange(info As NormalizedRangeInfo)
        Sub OnRangeControlChanged(rangeControl As IRangeControl)
        Sub OnResize()
        Sub Calculate(contentRect As Rectangle)
        Function ValidateScale(newScale As Double) As Double
    End Interface

    ''' <summary>Shows its client's content and a selected range between two values; dragging selects a new range.</summary>
    Partial Public Class RangeControl
        Inherits Control
        Implements IRangeControl, ISupportInitialize
        Private _client As IRangeControlClient
        Private _dragStart As Integer = -1

        Public Property BorderStyle As Controls.BorderStyles
        Public Property VisibleRangeScaleFactor As Double = 1
        Public Property RulerDelta As Object
        Public ReadOnly Property SelectedRange As New RangeControlRange(0.0, 1.0) Implements IRangeControl.SelectedRange
        Public Event RangeChanged As RangeChangedEventHandler

        Public Sub New()
            DoubleBuffered = True
            Height = 80
        End Sub

        Public Property Client As IRangeControlClient
            Get
                Return _client
            End Get
            Set(value As IRangeControlClient)
                _client = value
                _client?.OnRangeControlChanged(Me)
                Invalidate()
            End Set
        End Property

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            If _client Is Nothing OrElse Not _client.IsValid Then
                TextRenderer.DrawText(e.Graphics, If(_client?.InvalidText, ""), Font, ClientRectangle, ForeColor)
                Return
            End If
            Dim args As New RangeControlPaintEventArgs With {.Graphics = e.Graphics, .Cache = New Utils.Drawing.GraphicsCache(e.Graphics), .ContentBounds = ClientRectangle, .RangeControl = Me,
                .ActualRangeMinimum = _client.GetNormalizedValue(SelectedRange.Minimum), .ActualRangeMaximum = _client.GetNormalizedValue(SelectedRange.Maximum)}
            _client.Calculate(ClientRectangle)
            _client.DrawContent(args)
            Dim x1 = CalcX(args.ActualRangeMinimum), x2 = CalcX(args.ActualRangeMaximum)
            Using b As New SolidBrush(Color.FromArgb(60, SystemColors.Highlight))
                e.Graphics.FillRectangle(b, Math.Min(x1, x2), 0, Math.Abs(x2 - x1), Height)
            End Using
        End Sub

        Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
            MyBase.OnMouseDown(e)
            _dragStart = e.X
        End Sub

        Protected Overrides Sub OnMouseUp(e As MouseEventArgs)
            MyBase.OnMouseUp(e)
            ' The DevExpress RangeControl lets the user drag two thumbs or the selected area. This
            ' stub instead takes one drag across the control: on release, the pixels spanned,
            ' clamped to 0..Width, become the new range. Spans under one hundredth of the width
            ' are dropped. For example, with Width 200, a drag from 50 to 150 selects the
            ' normalized values 0.25 to 0.75.
            If _client Is Nothing OrElse _dragStart < 0 OrElse Width = 0 Then Return
            Dim a = Math.Max(0, Math.Min(_dragStart, e.X)) / Width, b = Math.Min(Width, Math.Max(_dragStart, e.X)) / Width
            _dragStart = -1
            If b - a < 0.01 Then Return
            SelectedRange.Minimum = _client.GetValue(a)
            SelectedRange.Maximum = _client.GetValue(b)
            _client.OnRangeChanged(SelectedRange.Minimum, SelectedRange.Maximum)
            RaiseEvent RangeChanged(Me, New RangeControlRangeEventArgs With {.Range = SelectedRange, .Sender = Me})
            Invalidate()
        End Sub

        Public Function CalcX(normalizedValue As Double) As Integer Implements IRangeControl.CalcX
            Return CInt(normalizedValue * Width)
        End Function

        Public Sub OnRangeMinimumChanged(range As Object) Implements IRangeControl.OnRangeMinimumChanged
            SelectedRange.Minimum = range
            Invalidate()
        End Sub

        Public Sub OnRangeMaximumChanged(range As Object) Implements IRangeControl.OnRangeMaximumChanged
            SelectedRange.Maximum = range
            Invalidate()
        End Sub

        Private Sub InvalidateRange() Implements IRangeControl.Invalidate
            Invalidate()
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    ''' <summary>Shows a small chart of its Data values in the view of its Properties (line, area, bar...).</summary>
    Partial Public Class SparklineEdit
        Inherits BaseEdit
        Public Property Data As Double()
        Protected Overrides Function CreateRepositoryItem() As Repository.RepositoryItem
            Return New Repository.RepositoryItemSparklineEdit
        End Function
        Public Shadows ReadOnly Property Properties As Repository.RepositoryItemSparklineEdit
            Get
                Return CType(MyBase.Properties, Repository.RepositoryItemSparklineEdit)
            End Get
        End Property
        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            Dim d = If(Data, New Double() {})
            If d.Length < 2 Then Return
            Properties.View?.Draw(e.Graphics, ClientRectangle, d)
        End Sub
    End Class
End Namespace

Namespace DevExpress.XtraEditors.Controls
    Partial Public Class ImageSliderCurrentImageIndexChangedEventArgs
        Inherits EventArgs
        Public Sub New(index As Integer)
            CurrentIndex = index
        End Sub
        Public ReadOnly Property CurrentIndex As Integer
    End Class

    Public Delegate Sub ImageSliderCurrentImageIndexChangedEventHandler(sender As Object, e As ImageSliderCurrentImageIndexChangedEventArgs)

    ''' <summary>Shows one of its Images at a time with previous/next buttons.</summary>
    Partial Public Class ImageSlider
        Inherits Control
        Implements ISupportInitialize
        ''' <summary>
        ''' The picture box always zooms the image, and LayoutMode is stored but never read. In
        ''' DevExpress, LayoutMode decides how the current image is fitted into the slider.
        ''' </summary>
        Private ReadOnly _picture As New PictureBox With {.Dock = DockStyle.Fill, .SizeMode = PictureBoxSizeMode.Zoom}
        Private _index As Integer = -1
        Public ReadOnly Property Images As New List(Of Image)
        Public ReadOnly Property Appearance As New AppearanceObject
        Public Property StyleController As Object
        Public Property BorderStyle As BorderStyles

        Public Sub SetCurrentImageIndex(index As Integer)
            CurrentImageIndex = index
        End Sub
        Public Property LayoutMode As Utils.Drawing.ImageLayoutMode
        Public Property AllowLooping As Boolean
        Public Event CurrentImageIndexChanged As ImageSliderCurrentImageIndexChangedEventHandler

        Public Sub New()
            Dim prev As New Button With {.Text = "<", .Dock = DockStyle.Left, .Width = 24}
            Dim nxt As New Button With {.Text = ">", .Dock = DockStyle.Right, .Width = 24}
            AddHandler prev.Click, Sub() SlidePrev()
            AddHandler nxt.Click, Sub() SlideNext()
            Controls.Add(_picture)
            Controls.Add(prev)
            Controls.Add(nxt)
        End Sub

        Public Property CurrentImageIndex As Integer
            Get
                Return _index
            End Get
            Set(value As Integer)
                If Images.Count = 0 Then Return
                _index = Math.Max(0, Math.Min(Images.Count - 1, value))
                _picture.Image = Images(_index)
                RaiseEvent CurrentImageIndexChanged(Me, New ImageSliderCurrentImageIndexChangedEventArgs(_index))
            End Set
        End Property

        Public Sub SlideNext()
            If Images.Count = 0 Then Return
            CurrentImageIndex = If(_index + 1 >= Images.Count, If(AllowLooping, 0, _index), _index + 1)
        End Sub

        Public Sub SlidePrev()
            If Images.Count = 0 Then Return
            CurrentImageIndex = If(_index <= 0, If(AllowLooping, Images.Count - 1, 0), _index - 1)
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
            If _index < 0 AndAlso Images.Count > 0 Then CurrentImageIndex = 0
        End Sub
    End Class
End Namespace

Namespace DevExpress.XtraEditors.Repository
    Partial Public Class RepositoryItemSparklineEdit
        Inherits RepositoryItem
        Public Property View As DevExpress.Sparkline.SparklineViewBase = New DevExpress.Sparkline.LineSparklineView
    End Class
End Namespace
