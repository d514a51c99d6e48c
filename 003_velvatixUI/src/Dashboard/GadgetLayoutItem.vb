' Defines a dashboard layout item that hosts a gadget control and keeps the gadget's template and
' display range in step with the layout, plus the property grid wrapper that edits them. The item
' keeps its own template and range strings. OnTemplateChanged copies both into the gadget and
' refreshes it whenever either one changes. The layout framework drives the control's lifetime
' through the fixed item interface: OnCreateControl builds the gadget from the type name and the
' gadget id, OnInitialize syncs it without a refresh, and OnDestroy disposes it. Text and
' ControlName redirect the layout's standard text and name to the display range and the gadget id.
Imports DevExpress.Utils
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraGrid
Imports DevExpress.XtraLayout
Imports DevExpress.XtraLayout.Customization
Imports velvatix.Helper
Imports velvatix.Helper.StrUtilities
Imports DevExpress.XtraLayout.Facades
Imports velvatix.Helper.spcExtensions
Imports System.ComponentModel

Namespace Dashboard
Public Class GadgetLayoutItem
    Inherits LayoutControlItem
    Implements IFixedLayoutControlItem


    Friend _template As String = String.Empty
    Friend _displayRange As String = String.Empty
    Protected _gadgetId As String = String.Empty
    ''' <summary>
    ''' Created together with the item so the property accessors have a control before the layout
    ''' asks for one; CreateControl replaces it and disposes the old instance.
    ''' </summary>
    Friend controlCore As UCGadget = New UCGadget()
    Public Overrides ReadOnly Property TypeName As String
        Get
            ' Built from the runtime type, so subclasses such as the Excel item report their own
            ' name without overriding this.
            Return Me.GetType.ToString.Leaf
        End Get
    End Property

    Public Property Template() As String
        Get
            Return _template
        End Get
        Set(ByVal value As String)

            value = Nz(value, String.Empty)
            ' Nothing becomes empty, and String.Equals compares ordinally. Setting "Sheet1" over
            ' "Sheet1" does nothing, while setting "sheet1" over "Sheet1" triggers a refresh.
            If Not String.Equals(_template, value) Then
                _template = value
                OnTemplateChanged()
            End If
        End Set
    End Property
    Public Property DisplayRange() As String
        Get
            Return _displayRange
        End Get
        Set(ByVal value As String)
            value = Nz(value, String.Empty)
            If Not String.Equals(_displayRange, value) Then
                _displayRange = value
                ' Changing only the range still pushes both values and refreshes, because
                ' OnTemplateChanged always copies the two together.
                OnTemplateChanged()
            End If
        End Set
    End Property

    Public Overrides Property CustomizationFormText() As String
        Get
            If controlCore IsNot Nothing Then
                ' Reads the gadget's copy of the template. The setter below writes only the item's
                ' own field and skips OnTemplateChanged, so a value set here reaches the gadget
                ' only on the next template change or initialization.
                Return controlCore._template
            Else
                Return String.Empty
            End If
        End Get
        Set(ByVal value As String)
            value = Nz(value, String.Empty)
            If Not String.Equals(_template, value) Then
                _template = value
            End If
        End Set
    End Property
    Public Overrides Property ControlName() As String
        Get
            ' The getter reports the running gadget's id, but the setter only records the id that
            ' CreateControl will use the next time it builds the gadget.
            Return controlCore.GadgetID
        End Get
        Set(ByVal value As String)
            _gadgetId = Nz(value, String.Empty)
        End Set
    End Property
    Public Overrides Property Text() As String
        Get
            ' Maps the layout item's text to the display range, so whatever the layout stores as
            ' text becomes the range and passes through the refreshing setter.
            Return Me._displayRange
        End Get
        Set(ByVal value As String)
            Me.DisplayRange = value
        End Set
    End Property
    Protected Sub OnTemplateChanged(Optional Refresh As Boolean = True)
        ' After OnDestroy the control is Nothing, and changes are then kept only on the item.
        If controlCore Is Nothing Then Return
        controlCore._template = Me._template
        controlCore._displayRange = _displayRange
        If Refresh Then
            controlCore.RefreshGadget()
        End If
    End Sub


#Region "#IFixedLayoutControlItem Members"
    Private Sub OnInitialize() Implements IFixedLayoutControlItem.OnInitialize
        ' Passes False so the gadget receives its settings without a redraw at this point.
        OnTemplateChanged(False)
        ' Hidden because the item's text holds the display range rather than a caption.
        TextVisible = False
    End Sub

    Private Sub OnDestroy() Implements IFixedLayoutControlItem.OnDestroy
        If controlCore IsNot Nothing Then
            controlCore.Dispose()
            ' Cleared so that later calls to OnTemplateChanged and ShowBorder see no control;
            ' BorderStyle does no such check and needs a live control.
            controlCore = Nothing
        End If
    End Sub

    Private ReadOnly Property AllowChangeTextLocation() As Boolean Implements IFixedLayoutControlItem.AllowChangeTextLocation
        Get
            Return False
        End Get
    End Property

    Private ReadOnly Property AllowChangeTextVisibility() As Boolean Implements IFixedLayoutControlItem.AllowChangeTextVisibility
        Get
            Return False
        End Get
    End Property

    Private ReadOnly Property AllowClipText() As Boolean Implements IFixedLayoutControlItem.AllowClipText
        Get
            ' return false, when using Tooltip
            Return False
        End Get
    End Property

    Private Property Owner() As ILayoutControl Implements IFixedLayoutControlItem.Owner
        Get
            Return MyBase.Owner
        End Get
        Set(ByVal value As ILayoutControl)
            MyBase.Owner = value
        End Set
    End Property

    Private Function OnCreateControl() As Control Implements IFixedLayoutControlItem.OnCreateControl
        Return Me.CreateControl()
    End Function

    Private ReadOnly Property CustomizationName() As String Implements IFixedLayoutControlItem.CustomizationName
        Get
            ' With no title this yields the name followed by a trailing space, for example "Gadget
            ' ".
            Return GetGadgetName() & " " & GetGadgetTitle()

        End Get
    End Property

    Private ReadOnly Property CustomizationImage() As System.Drawing.Image Implements IFixedLayoutControlItem.CustomizationImage
        Get
            Return GetGadgetIcon()
        End Get
    End Property

    Protected Function GetGadgetTitle() As String
        ' Uses the control the layout currently hosts rather than controlCore, so the title stays
        ' empty until that control is a UCGadget.
        If Me.Control IsNot Nothing Then
            Dim ucG = TryCast(Me.Control, UCGadget)
            If ucG IsNot Nothing Then
                Return ucG.Title
            End If
        End If
        Return String.Empty
    End Function

    ''' <summary>
    ''' Create a UI for this gadget.
    ''' </summary>
    Private Function CreateControl() As Control
        Dim previousCore As UCGadget = controlCore
        ' An empty id or the default "Gadget" selects the loader call without an id; any other
        ' value is passed to the loader as the gadget id.
        If String.IsNullOrWhiteSpace(_gadgetId) OrElse _gadgetId = "Gadget" Then
            controlCore = GadgetLoader.CreateGadget(Me.GetType.ToString, String.Empty, Nothing)
        Else
            controlCore = GadgetLoader.CreateGadget(Me.GetType.ToString, _gadgetId)
        End If
        ' The old instance is disposed only when the loader returned a different object, so a
        ' reused instance stays alive.
        If previousCore IsNot Nothing AndAlso previousCore IsNot controlCore Then
            previousCore.Dispose()
        End If

        Return controlCore
    End Function

    Protected Overridable Function GetGadgetName() As String
        Return "Gadget"
    End Function
    Protected Overridable Function GetGadgetIcon() As System.Drawing.Image
        Return velvatix.BO.ResourceProxy.GetImg("miniGadget")
    End Function
#End Region

    Public Property ShowBorder() As Boolean
        Get
            ' With no control the border counts as shown, and the setter then does nothing.
            Return If(Not controlCore Is Nothing, controlCore._showBorder, True)
        End Get
        Set(ByVal value As Boolean)
            If Not controlCore Is Nothing Then
                If controlCore._showBorder <> value Then
                    controlCore._showBorder = value
                End If
            End If
        End Set
    End Property
    Public Overridable Property BorderStyle() As BorderStyles
        Get
            ' Reads and writes the gadget's root panel directly, so the value is whatever the
            ' current control has.
            Return controlCore.GadgetRootPanel.BorderStyle
        End Get
        Set(value As BorderStyles)
            If controlCore.GadgetRootPanel.BorderStyle <> value Then
                controlCore.GadgetRootPanel.BorderStyle = value
            End If
        End Set
    End Property
End Class

Public Class GadgetLayoutItemProperties
    Inherits BasePropertyGridObjectWrapper

    Protected ReadOnly Property Gadget As GadgetLayoutItem
        Get
            ' The accessors below need the wrapped object to be a GadgetLayoutItem, because
            ' TryCast gives Nothing otherwise.
            Return TryCast(WrappedObject, GadgetLayoutItem)
        End Get
    End Property

    <Description("The Gadget Template text")> _
    Public Property Template() As String
        Get
            Return Gadget.Template
        End Get
        Set(ByVal value As String)
            ' Forwarded to the item's setter so that its equality check and the gadget refresh
            ' both apply.
            Gadget.Template = value
        End Set
    End Property
    <Description("The Gadget Display range")> _
    Public Property DisplayRange() As String
        Get
            Return Gadget.DisplayRange
        End Get
        Set(ByVal value As String)
            Gadget.DisplayRange = value
        End Set
    End Property

    <Category("3.Appearance"), Description("The Gadget border"), DefaultValue(BorderStyles.NoBorder)>
    Public Property BorderStyle As BorderStyles
        Get
            Return Gadget.BorderStyle
        End Get
        Set(value As BorderStyles)
            Gadget.BorderStyle = value
        End Set
    End Property

    Public Overrides Function Clone() As BasePropertyGridObjectWrapper
        Return New GadgetLayoutItemProperties
    End Function

End Class
End Namespace
