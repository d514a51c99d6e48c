' Stand-in for DevExpress.XtraBars.Docking2010 (DocumentManager, DocumentContainer, WindowsUIButtonPanel) and
' Docking2010.Views.WindowsUI (WindowsUIView, content containers, tiles, document/delegate actions, navigation):
' a view shows the control of its active container's document filling the manager's container control.
Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms
Imports DevExpress.XtraBars.Docking2010.Views
Imports DevExpress.XtraBars.Docking2010.Views.WindowsUI

Namespace DevExpress.XtraBars.Docking2010
    ''' <summary>Keeps the documents and shows them through its View inside ContainerControl.</summary>
    Partial Public Class DocumentManager
        Inherits Component
        Implements ISupportInitialize
        Private _view As BaseView

        Public Sub New()
        End Sub
        Public Sub New(container As IContainer)
            container?.Add(Me)
        End Sub

        Public Property ContainerControl As ContainerControl
        Public Property MdiParent As Form
        Public Property MenuManager As Object
        Public ReadOnly Property ViewCollection As New List(Of BaseView)

        Public Property View As BaseView
            Get
                Return _view
            End Get
            Set(value As BaseView)
                _view = value
                If value IsNot Nothing Then
                    value.Manager = Me
                    If Not ViewCollection.Contains(value) Then ViewCollection.Add(value)
                End If
            End Set
        End Property

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    ''' <summary>The panel that holds a document's control.</summary>
    Partial Public Class DocumentContainer
        Inherits Panel
        Public Sub New(document As BaseDocument)
            Me.Document = document
            Dock = DockStyle.Fill
            If document?.Control IsNot Nothing Then
                document.Control.Dock = DockStyle.Fill
                Controls.Add(document.Control)
            End If
        End Sub
        Public ReadOnly Property Document As BaseDocument
    End Class

    Public Enum ImageLocation
        [Default] = 0
        BeforeText = 3
        AfterText = 4
    End Enum

    Public Enum ButtonStyle
        PushButton = 0
    End Enum

    Partial Public Class WindowsUIButton
        Implements XtraEditors.ButtonPanel.IBaseButton
        Public Sub New()
        End Sub
        Public Sub New(caption As String, image As Image, imageIndex As Integer, imageLocation As ImageLocation, style As ButtonStyle, toolTip As String,
                       useCaption As Boolean, groupIndex As Integer, enabled As Boolean, superTip As Object, visible As Boolean, checked As Boolean,
                       isLeft As Boolean, tag As Object, uri As String, visibleIndex As Integer, isSeparator As Boolean, isShared As Boolean)
            Me.Caption = caption
            Me.Image = image
            Me.Style = style
            Me.ToolTip = toolTip
            Me.UseCaption = useCaption
            Me.Enabled = enabled
            Me.Visible = visible
            Me.Checked = checked
            Me.Tag = tag
        End Sub
        Public Sub New(caption As String, image As Image)
            Me.Caption = caption : Me.Image = image
        End Sub
        Public Property Caption As String
        Public Property Image As Image
        Public Property Tag As Object
        Public Property ToolTip As String
        Public Property Enabled As Boolean = True
        Public Property Visible As Boolean = True
        Public Property Checked As Boolean
        Public Property UseCaption As Boolean = True
        Public Property Style As ButtonStyle
        Public Property ImageUri As String
    End Class

    Partial Public Class ButtonEventArgs
        Inherits EventArgs
        Public Sub New(button As Object)
            Me.Button = button
        End Sub
        Public ReadOnly Property Button As Object
    End Class

    Public Delegate Sub ButtonEventHandler(sender As Object, e As ButtonEventArgs)

    ''' <summary>A row of buttons that raises ButtonClick.</summary>
    Partial Public Class WindowsUIButtonPanel
        Inherits FlowLayoutPanel
        Public ReadOnly Property Buttons As New List(Of Object)
        Public Property ContentAlignment As ContentAlignment
        Public Event ButtonClick As ButtonEventHandler

        Public Sub New()
            Height = 40
        End Sub

        ''' <summary>Shows the Buttons list as WinForms buttons.</summary>
        Public Sub RebuildButtons()
            Controls.Clear()
            For Each b In Buttons
                Dim wb = TryCast(b, WindowsUIButton)
                If wb IsNot Nothing AndAlso Not wb.Visible Then Continue For
                Dim btn As New Button With {.Text = If(wb?.Caption, b.ToString()), .Image = wb?.Image, .AutoSize = True, .Enabled = If(wb Is Nothing OrElse wb.Enabled, True, False)}
                Dim item = b
                AddHandler btn.Click, Sub() RaiseEvent ButtonClick(Me, New ButtonEventArgs(item))
                Controls.Add(btn)
            Next
        End Sub

        Protected Overrides Sub OnCreateControl()
            MyBase.OnCreateControl()
            RebuildButtons()
        End Sub
    End Class
End Namespace

Namespace DevExpress.XtraBars.Docking2010.Views
    Partial Public Class BaseView
        Inherits Component
        Implements ISupportInitialize
        Public Property Manager As DocumentManager
        Public Property Caption As String

        ''' <summary>Asks the QueryControl handlers for the control of a document that has none.</summary>
        Protected Friend Function EnsureControl(doc As BaseDocument) As Control
            ' This stub returns the document's Control as it is and raises no QueryControl event,
            ' so a document without a control shows an empty container, unlike DevExpress views,
            ' which raise QueryControl to get a control for such a document.
            Return doc.Control
        End Function

        Public Sub BeginUpdate()
        End Sub
        Public Sub EndUpdate()
        End Sub
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    ''' <summary>A document: a control shown by a view.</summary>
    Partial Public Class BaseDocument
        Inherits Component
        Public Property Control As Control
        Public Property Caption As String
        Public Property ControlName As String
        Public Property Tag As Object
        Public Property Image As Image
        Public Property Manager As DocumentManager
        Public ReadOnly Property Properties As New DocumentProperties
    End Class

    Partial Public Class DocumentProperties
    End Class

End Namespace

Namespace DevExpress.XtraBars.Docking2010.Views.WindowsUI
    Public Enum ActionEdge
        [Default] = 0
        Left = 1
        Right = 2
        Top = 3
        Bottom = 4
    End Enum

    Public Enum ActionType
        [Default] = 0
        Context = 1
        Navigation = 2
        Service = 3
    End Enum

    Public Enum ActionBehavior
        [Default] = 0
        HideBarOnClick = 1
    End Enum

    Public Enum NavigationMode
        [New] = 0
        Refresh = 3
    End Enum

    ''' <summary>Where a navigation comes from and goes to.</summary>
    Public Interface INavigationArgs
        ReadOnly Property Source As IContentContainer
        ReadOnly Property Target As IContentContainer
        Property Parameter As Object
        ReadOnly Property NavigationMode As NavigationMode
    End Interface

    Partial Public Class NavigationArgs
        Implements INavigationArgs
        Public Sub New(source As IContentContainer, target As IContentContainer, mode As NavigationMode)
            Me.Source = source : Me.Target = target : Me.NavigationMode = mode
        End Sub
        Public ReadOnly Property Source As IContentContainer Implements INavigationArgs.Source
        Public ReadOnly Property Target As IContentContainer Implements INavigationArgs.Target
        Public Property Parameter As Object Implements INavigationArgs.Parameter
        Public ReadOnly Property NavigationMode As NavigationMode Implements INavigationArgs.NavigationMode
    End Class

    ''' <summary>A control that wants to know when the view navigates to or from its container.</summary>
    Public Interface ISupportNavigation
        Sub OnNavigatedTo(args As INavigationArgs)
        Sub OnNavigatedFrom(args As INavigationArgs)
    End Interface

    Public Interface IDocumentActionCommand
        Function CanExecute(parameter As Object) As Boolean
        Sub Execute(parameter As Object)
    End Interface

    Friend Class DelegateCommand
        Implements IDocumentActionCommand
        Private ReadOnly _can As Func(Of Boolean)
        Private ReadOnly _exec As Action
        Public Sub New(canExecute As Func(Of Boolean), execute As Action)
            _can = canExecute : _exec = execute
        End Sub
        Public Function CanExecute(parameter As Object) As Boolean Implements IDocumentActionCommand.CanExecute
            Return _can Is Nothing OrElse _can()
        End Function
        Public Sub Execute(parameter As Object) Implements IDocumentActionCommand.Execute
            _exec?.Invoke()
        End Sub
    End Class

    ''' <summary>An action button of a document: caption, image and a command run through the given lambdas.</summary>
    Partial Public Class DocumentAction
        Public Sub New()
        End Sub
        Public Sub New(canExecute As Func(Of Boolean), execute As Action)
            Command = New DelegateCommand(canExecute, execute)
        End Sub
        Public Sub New(canExecute As Func(Of Object, Boolean), execute As Action(Of Object))
            Command = New DelegateCommand(Function() canExecute(Nothing), Sub() execute(Nothing))
        End Sub
        Public Property Caption As String
        Public Property Description As String
        Public Property Image As Image
        Public Property ImageUri As String
        Public Property Tag As Object
        Public Property Command As IDocumentActionCommand
        Public Property Behavior As ActionBehavior
    End Class

    Partial Public Class DelegateAction
        Inherits DocumentAction
        Public Sub New(canExecute As Func(Of Boolean), execute As Action)
            MyBase.New(canExecute, execute)
        End Sub
        Public Property Edge As ActionEdge
        Public Property Type As ActionType
    End Class

    ''' <summary>The buttons of a container; Merge/Unmerge add or remove a part's document actions.</summary>
    Partial Public Class ContentContainerButtonCollection
        Inherits List(Of Object)
        Private _updating As Integer
        Public Event CollectionChanged As EventHandler

        Public Sub BeginUpdate()
            _updating += 1
        End Sub

        Public Sub EndUpdate()
            If _updating > 0 Then _updating -= 1
            If _updating = 0 Then RaiseEvent CollectionChanged(Me, EventArgs.Empty)
        End Sub

        Private Sub Merge(actions As IEnumerable)
            For Each a In actions
                If Not Contains(a) Then Add(a)
            Next
        End Sub

        Private Sub Unmerge(actions As IEnumerable)
            For Each a In actions
                Remove(a)
            Next
        End Sub
    End Class

    ''' <summary>A container a WindowsUIView navigates to.</summary>
    Public Interface IContentContainer
        Property Name As String
        Property Caption As String
        Property Subtitle As String
        Property Parent As IContentContainer
        ReadOnly Property Buttons As ContentContainerButtonCollection
    End Interface

    Partial Public Class BaseContentContainer
        Inherits Component
        Implements IContentContainer
        Public Property Name As String Implements IContentContainer.Name
        Public Property Caption As String Implements IContentContainer.Caption
        Public Property Subtitle As String Implements IContentContainer.Subtitle
        Public Property Parent As IContentContainer Implements IContentContainer.Parent
        Public ReadOnly Property Buttons As New ContentContainerButtonCollection Implements IContentContainer.Buttons
        Public Property Manager As DocumentManager
        Public ReadOnly Property Properties As New ContentContainerProperties
        Public Property Image As Image
        Public Event ButtonClick As ButtonEventHandler

        ''' <summary>The documents the container shows, first the active one.</summary>
        Public Overridable Function GetDocuments() As IEnumerable(Of BaseDocument)
            Return Enumerable.Empty(Of BaseDocument)()
        End Function

        Public Sub BeginUpdate()
        End Sub
        Public Sub EndUpdate()
        End Sub

        Protected Friend Sub RaiseButtonClick(button As Object)
            RaiseEvent ButtonClick(Me, New ButtonEventArgs(button))
        End Sub
    End Class

    Partial Public Class ContentContainerProperties
        Public Property AllowHtmlDraw As Utils.DefaultBoolean
        Public Property ItemSize As XtraEditors.TileItemSize
        Public Property ShowGroupText As Utils.DefaultBoolean
        Public Property IndentBetweenGroups As Integer
        Public Property Orientation As Orientation
    End Class

    Partial Public Class Document
        Inherits BaseDocument
    End Class

    Partial Public Class DocumentCollection
        Inherits System.Collections.ObjectModel.Collection(Of Document)
        Public Sub AddRange(docs As Document())
            For Each d In docs
                Add(d)
            Next
        End Sub
    End Class

    Partial Public Class Page
        Inherits BaseContentContainer
        Public Sub New()
        End Sub
        Public Sub New(document As Document)
            Me.Document = document
        End Sub
        Public Property Document As Document
        Public Overrides Function GetDocuments() As IEnumerable(Of BaseDocument)
            Return If(Document Is Nothing, Enumerable.Empty(Of BaseDocument)(), {CType(Document, BaseDocument)})
        End Function
    End Class

    Partial Public Class DocumentGroup
        Inherits BaseContentContainer
        Public ReadOnly Property Items As New DocumentCollection
        Public Overrides Function GetDocuments() As IEnumerable(Of BaseDocument)
            Return Items.Cast(Of BaseDocument)()
        End Function
    End Class

    Partial Public Class Flyout
        Inherits BaseContentContainer
        Public Property Document As Document
        Public Property Action As FlyoutAction
        Public Overrides Function GetDocuments() As IEnumerable(Of BaseDocument)
            Return If(Document Is Nothing, Enumerable.Empty(Of BaseDocument)(), {CType(Document, BaseDocument)})
        End Function
    End Class

    Partial Public Class FlyoutAction
        Public Property Caption As String
        Public Property Description As String
        Public ReadOnly Property Commands As New List(Of Object)
    End Class

    Partial Public Class TileProperties
        Public Property ItemSize As Integer
        Public Property AllowHtmlDraw As Utils.DefaultBoolean
        Public Property ShowGroupText As Utils.DefaultBoolean
    End Class

    ''' <summary>A tile: a button on a TileContainer that opens its document or raises Click.</summary>
    Partial Public Class BaseTile
        Inherits Component
        Public Property Name As String
        Public Property Group As String
        Public Property Tag As Object
        Public Property Visible As Boolean = True
        Public Property Checked As Boolean?
        Public Property ActivationTarget As IContentContainer
        Public ReadOnly Property Properties As New TileProperties
        Public ReadOnly Property Elements As New XtraEditors.TileItemElementCollection
        Public ReadOnly Property Frames As New XtraEditors.TileItemFrameCollection
        Public ReadOnly Property Appearances As New XtraEditors.TileItemAppearances
        Public ReadOnly Property AppearanceItem As New Utils.AppearanceObject
        Public Property BackgroundImage As Image
        Public Event Click As TileClickEventHandler
        ''' <summary>The text of the first element that has text (an image-only element may come first), else the name.</summary>
        Public ReadOnly Property Text As String
            Get
                Return If(Elements.FirstOrDefault(Function(e) Not String.IsNullOrEmpty(e.Text))?.Text, Name)
            End Get
        End Property
        Protected Friend Sub RaiseClick()
            RaiseEvent Click(Me, New TileClickEventArgs(Me))
        End Sub
    End Class

    Partial Public Class Tile
        Inherits BaseTile
        Public Property Document As BaseDocument
    End Class

    Partial Public Class TileClickEventArgs
        Inherits EventArgs
        Public Sub New(tile As BaseTile)
            Me.Tile = tile
        End Sub
        Public ReadOnly Property Tile As BaseTile
        Public Property Handled As Boolean
    End Class

    Public Delegate Sub TileClickEventHandler(sender As Object, e As TileClickEventArgs)

    Partial Public Class TileContainer
        Inherits BaseContentContainer
        Public ReadOnly Property Items As New List(Of BaseTile)
        Public Event Click As TileClickEventHandler
        Protected Friend Sub RaiseTileClick(tile As BaseTile)
            RaiseEvent Click(Me, New TileClickEventArgs(tile))
        End Sub
    End Class

    Partial Public Class ContentContainerCollection
        Inherits System.Collections.ObjectModel.Collection(Of IContentContainer)
        Public Sub AddRange(items As IContentContainer())
            For Each i In items
                Add(i)
            Next
        End Sub
        Default Public Overloads ReadOnly Property Item(name As String) As IContentContainer
            Get
                Return Me.FirstOrDefault(Function(c) c.Name = name)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Shows one content container at a time in the manager's container control: a caption bar with the container's
    ''' buttons (document and delegate actions), then its documents' controls (a tile container shows its tiles).
    ''' Navigating calls ISupportNavigation.OnNavigatedFrom/OnNavigatedTo on the documents' controls.
    ''' </summary>
    Partial Public Class WindowsUIView
        Inherits BaseView
        Private _active As IContentContainer
        Private _host As Panel

        Public ReadOnly Property ContentContainers As New ContentContainerCollection
        Public ReadOnly Property Tiles As New List(Of BaseTile)
        Public ReadOnly Property Controller As New WindowsUIViewController
        Public Event TileClick As TileClickEventHandler

        Public Sub New()
            Controller.View = Me
        End Sub

        Public Sub ActivateContainer(container As IContentContainer)
            ActivateContainer(container, Nothing)
        End Sub

        Public Sub ActivateContainer(container As IContentContainer, parameter As Object)
            If container Is Nothing Then Return
            If Not ContentContainers.Contains(container) Then ContentContainers.Add(container)
            Dim prev = _active
            Dim args As New NavigationArgs(prev, container, NavigationMode.New) With {.Parameter = parameter}
            If prev IsNot Nothing Then
                For Each d In DocumentsOf(prev)
                    TryCast(d.Control, ISupportNavigation)?.OnNavigatedFrom(args)
                Next
            End If
            _active = container
            Show(container)
            For Each d In DocumentsOf(container)
                TryCast(d.Control, ISupportNavigation)?.OnNavigatedTo(args)
            Next
        End Sub

        ''' <summary>Goes back to the parent container, or closes a document's container.</summary>
        Public Sub GoBack()
            If _active?.Parent IsNot Nothing Then ActivateContainer(_active.Parent)
        End Sub

        Private Shared Function DocumentsOf(c As IContentContainer) As IEnumerable(Of BaseDocument)
            Dim b = TryCast(c, BaseContentContainer)
            Return If(b Is Nothing, Enumerable.Empty(Of BaseDocument)(), b.GetDocuments().ToList())
        End Function

        Private Sub Show(container As IContentContainer)
            Dim owner = Manager?.ContainerControl
            If owner Is Nothing Then owner = Manager?.MdiParent
            If owner Is Nothing Then Return
            If _host Is Nothing Then
                _host = New Panel With {.Dock = DockStyle.Fill}
                owner.Controls.Add(_host)
                _host.BringToFront()
            End If
            _host.SuspendLayout()
            For Each c As Control In _host.Controls.Cast(Of Control).ToList()
                _host.Controls.Remove(c)
                If TypeOf c Is DocumentContainer Then c.Controls.Clear()
            Next
            Dim bar As New FlowLayoutPanel With {.Dock = DockStyle.Top, .Height = 40, .AutoSize = True, .BackColor = SystemColors.ControlLight}
            If container.Parent IsNot Nothing Then
                Dim back As New Button With {.Text = "<", .Width = 32, .Height = 32}
                AddHandler back.Click, Sub() GoBack()
                bar.Controls.Add(back)
            End If
            bar.Controls.Add(New Label With {.Text = container.Caption, .AutoSize = True, .Font = New Font(Control.DefaultFont.FontFamily, 14), .Padding = New Padding(4, 6, 12, 0)})
            For Each b In container.Buttons
                Dim act = TryCast(b, DocumentAction)
                Dim btn As New Button With {.Text = If(act?.Caption, b.ToString()), .AutoSize = True, .Height = 32, .Image = act?.Image, .TextImageRelation = TextImageRelation.ImageBeforeText}
                If act?.Command IsNot Nothing Then
                    btn.Enabled = act.Command.CanExecute(Nothing)
                    AddHandler btn.Click, Sub() act.Command.Execute(Nothing)
                Else
                    Dim item = b
                    AddHandler btn.Click, Sub() TryCast(container, BaseContentContainer)?.RaiseButtonClick(item)
                End If
                bar.Controls.Add(btn)
            Next
            Dim tc = TryCast(container, TileContainer)
            If tc IsNot Nothing Then
                Dim tiles As New FlowLayoutPanel With {.Dock = DockStyle.Fill, .AutoScroll = True}
                For Each t In tc.Items.Where(Function(x) x.Visible)
                    Dim tile = t
                    Dim tb As New Button With {.Text = tile.Text, .Size = New Size(150, 100), .Image = tile.Elements.Cast(Of XtraEditors.TileItemElement)().FirstOrDefault()?.Image,
                        .TextImageRelation = TextImageRelation.ImageAboveText, .BackColor = If(tile.Appearances.Normal.BackColor.IsEmpty, Color.SteelBlue, tile.Appearances.Normal.BackColor), .ForeColor = Color.White}
                    AddHandler tb.Click, Sub() OnTileClick(tc, tile)
                    tiles.Controls.Add(tb)
                Next
                _host.Controls.Add(tiles)
            Else
                Dim docs = DocumentsOf(container).ToList()
                If docs.Count = 1 Then
                    EnsureControl(docs(0))
                    _host.Controls.Add(New DocumentContainer(docs(0)))
                ElseIf docs.Count > 1 Then
                    Dim tabs As New TabControl With {.Dock = DockStyle.Fill}
                    For Each d In docs
                        EnsureControl(d)
                        Dim tp As New TabPage(If(d.Caption, d.Control?.Text))
                        tp.Controls.Add(New DocumentContainer(d))
                        tabs.TabPages.Add(tp)
                    Next
                    _host.Controls.Add(tabs)
                End If
            End If
            _host.Controls.Add(bar)
            _host.ResumeLayout()
        End Sub

        Private Sub OnTileClick(tc As TileContainer, tile As BaseTile)
            Dim e As New TileClickEventArgs(tile)
            RaiseEvent TileClick(Me, e)
            If e.Handled Then Return
            tile.RaiseClick()
            tc.RaiseTileClick(tile)
            ' Only ActivationTarget is followed here, and a Tile's Document is never opened on
            ' click in this stub, unlike DevExpress, where clicking a Tile shows its Document.
            If tile.ActivationTarget IsNot Nothing Then
                If tile.ActivationTarget.Parent Is Nothing Then tile.ActivationTarget.Parent = tc
                ActivateContainer(tile.ActivationTarget)
            End If
        End Sub

    End Class

    Partial Public Class WindowsUIViewController
        Public Property View As WindowsUIView
        Public Function Activate(container As IContentContainer) As Boolean
            View?.ActivateContainer(container)
            Return View IsNot Nothing
        End Function
    End Class
End Namespace

Namespace DevExpress.XtraEditors.ButtonPanel
    Public Interface IBaseButton
    End Interface
End Namespace
