' Exposes a button-edit editor to the form designer and to grids. velvatixButtonEditLayoutItem
' hosts the editor inside a layout. velvatixButtonEditLayoutItemProperties is the object the
' property grid edits: each property resolves the layout item from WrappedObject and, for editor
' settings, the hosted velvatixButtonEdit, then reads or writes straight through to them. The
' wrapper keeps no state of its own, so every change lands on the live item or editor at once.
' riButtonEdit registers under a fixed name so that repositories and grids create a
' velvatixButtonEdit for it.
Imports System.ComponentModel
Imports System.Drawing.Design
Imports DevExpress.Utils
Imports DevExpress.XtraEditors.Mask
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraLayout
Imports velvatix.BO.Forms

Namespace Forms

    ''' <summary>
    ''' Layout item that hosts a velvatixButtonEdit. The form designer reaches the editor through
    ''' GetEditor.
    ''' </summary>
    Public Class velvatixButtonEditLayoutItem
        Inherits LayoutControlItem


        ''' <summary>
        ''' Returns Nothing when the hosted control is not a velvatixButtonEdit. The wrapper
        ''' properties below call members on the result without checking it.
        ''' </summary>
        Public Function GetEditor() As velvatixButtonEdit
            Return TryCast(Control, velvatixButtonEdit)
        End Function

    End Class


    Public Class velvatixButtonEditLayoutItemProperties
        Inherits BasePropertyGridObjectWrapper

        ''' <summary>
        ''' Every property below dereferences this value, so the wrapped object must be a
        ''' velvatixButtonEditLayoutItem.
        ''' </summary>
        Protected ReadOnly Property LayoutItem() As velvatixButtonEditLayoutItem
            Get
                Return TryCast(WrappedObject, velvatixButtonEditLayoutItem)
            End Get
        End Property


#Region "Caption's Appearance"
        ''' <summary>
        ''' The setter copies settings into the appearance object the item already owns, using
        ''' Assign, instead of replacing that object. Passing Nothing resets the caption appearance
        ''' to empty defaults rather than keeping the previous look.
        ''' </summary>
        <Category("2.Caption"), Description("The textbox appearance")>
        <CustomDisplayName("Caption Appearance")>
        Public Property AppearanceItemCaption() As AppearanceObject
            Get
                Return LayoutItem.AppearanceItemCaption
            End Get
            Set(ByVal value As AppearanceObject)
                If (value Is Nothing) Then
                    LayoutItem.AppearanceItemCaption.Assign(AppearanceDefault.Empty)
                Else
                    LayoutItem.AppearanceItemCaption.Assign(value)
                End If

            End Set
        End Property

        ''' <summary>
        ''' Passes straight through to the layout item's caption image, with no copy and no check
        ''' for Nothing.
        ''' </summary>
        <Category("2.Caption"), CustomDisplayName("Image"), Description("The textbox appearance")>
        Public Property Image() As Image
            Get
                Return Me.LayoutItem.Image
            End Get
            Set(ByVal value As Image)
                Me.LayoutItem.Image = value
            End Set
        End Property

#End Region

#Region "Control's Appearance"
        <Category("3.TextBox"), CustomDisplayName("Text Appearance"), Description("The textbox appearance")>
        Public Property Appearance() As AppearanceObject
            Get
                ' Returns the editor's live appearance object, so edits the grid makes to its
                ' sub-properties change the editor directly.
                Return LayoutItem.GetEditor().Properties.Appearance
            End Get
            Set(ByVal value As AppearanceObject)
                If (value Is Nothing) Then
                    LayoutItem.GetEditor().Properties.Appearance.Assign(AppearanceDefault.Empty)
                Else
                    LayoutItem.GetEditor().Properties.Appearance.Assign(value)
                End If
            End Set
        End Property


        <Category("3.TextBox"), CustomDisplayName("Focused Text Appearance"), Description("The textbox appearance")>
        Public Property AppearanceFocused() As AppearanceObject
            Get
                Return LayoutItem.GetEditor().Properties.AppearanceFocused
            End Get
            Set(ByVal value As AppearanceObject)
                If (value Is Nothing) Then
                    LayoutItem.GetEditor().Properties.AppearanceFocused.Assign(AppearanceDefault.Empty)
                Else
                    LayoutItem.GetEditor().Properties.AppearanceFocused.Assign(value)
                End If
            End Set
        End Property


        ''' <summary>
        ''' The getter reads only MaximumSize. The setter writes the value to both MaximumSize and
        ''' Size, so the control is resized to the new cap at once; for example, setting 200x20
        ''' leaves the editor exactly 200x20.
        ''' </summary>
        <Category("3.TextBox"), CustomDisplayName("ControlMaximumSize"), Description("The textbox appearance")>
        Public Property ControlMaximumSize() As Size
            Get
                Return LayoutItem.GetEditor().MaximumSize
            End Get
            Set(ByVal value As Size)
                LayoutItem.GetEditor().MaximumSize = value
                LayoutItem.GetEditor().Size = value
            End Set
        End Property


        ''' <summary>
        ''' The two branches work in a different order. Turning fill on also clears the editor's
        ''' MaximumSize to Size.Empty, which WinForms treats as no limit, so an earlier cap cannot
        ''' stop the control from filling. Turning fill off first switches the item to custom size
        ''' constraints and only then clears the flag.
        ''' </summary>
        <Category("3.TextBox"), CustomDisplayName("FillControlToClientArea"), Description("The textbox appearance")>
        Public Property FillControlToClientArea() As Boolean
            Get
                Return LayoutItem.FillControlToClientArea
            End Get
            Set(ByVal value As Boolean)
                If value Then
                    Me.LayoutItem.FillControlToClientArea = value
                    Me.LayoutItem.GetEditor().MaximumSize = Size.Empty
                Else
                    Me.LayoutItem.SizeConstraintsType = SizeConstraintsType.Custom
                    Me.LayoutItem.FillControlToClientArea = value
                End If
            End Set
        End Property


        <Category("3.TextBox"), CustomDisplayName("ControlAlignment"), Description("The textbox alignment")>
        Public Property ControlAlignment() As ContentAlignment
            Get
                Return LayoutItem.ControlAlignment
            End Get
            Set(ByVal value As ContentAlignment)
                LayoutItem.ControlAlignment = value
            End Set
        End Property
#End Region

#Region "Editing Behaviours"
        <Category("4.Editing Behaviours"), CustomDisplayName("Mask"), Description("The textbox edit mask")>
        Public Property Mask() As MaskProperties
            Get
                Return LayoutItem.GetEditor().Properties.Mask
            End Get
            Set(ByVal value As MaskProperties)
                ' A Nothing mask is ignored. Any other mask has its settings copied into the
                ' editor's existing mask object, so the editor keeps its own instance.
                If value IsNot Nothing Then LayoutItem.GetEditor().Properties.Mask.Assign(value)
            End Set
        End Property

        <Category("4.Editing Behaviours"), CustomDisplayName("MaxLength"), Description("The textbox edit mask")>
        Public Property MaxLength() As Integer
            Get
                Return LayoutItem.GetEditor().Properties.MaxLength
            End Get
            Set(ByVal value As Integer)
                LayoutItem.GetEditor().Properties.MaxLength = value
            End Set
        End Property

        <Category("4.Editing Behaviours"), CustomDisplayName("CharacterCasing"), Description("The textbox edit mask")>
        Public Property CharacterCasing() As CharacterCasing
            Get
                Return LayoutItem.GetEditor().Properties.CharacterCasing
            End Get
            Set(ByVal value As CharacterCasing)
                LayoutItem.GetEditor().Properties.CharacterCasing = value
            End Set
        End Property
#End Region

#Region "Lookup Code"
        ''' <summary>
        ''' The getter reads the editor's backing field _lookupCode directly. The setter goes
        ''' through the LookupCode property, so only writes run whatever logic that property holds.
        ''' </summary>
        <Category("5.Lookup list")>
        <CustomDisplayName("LookupCode"), Description("The lookup list")>
        Public Property LookupCode() As String
            Get
                Return LayoutItem.GetEditor()._lookupCode
            End Get
            Set(ByVal value As String)
                LayoutItem.GetEditor().LookupCode = value
            End Set
        End Property

        <Category("5.Lookup list")>
        <CustomDisplayName("IsMultiValues"), Description("The lookup list")>
        Public Property IsMultiValues() As Boolean
            Get
                Return LayoutItem.GetEditor().IsMultiValues
            End Get
            Set(ByVal value As Boolean)
                LayoutItem.GetEditor().IsMultiValues = value
            End Set
        End Property


        <Category("5.Lookup list")>
        <CustomDisplayName("NewCommand"), Description("The Command for adding a new record")>
        Public Property NewCommand() As String
            Get
                Return LayoutItem.GetEditor().NewCommand
            End Get
            Set(ByVal value As String)
                LayoutItem.GetEditor().NewCommand = value
            End Set
        End Property

        ''' <summary>
        ''' The getter returns the editor's own list, so commands added or edited in the grid change
        ''' the editor directly.
        ''' </summary>
        <Category("5.Lookup list")>
        <CustomDisplayName("UrlCommand"), Description("The lookup list")>
        Public Property UrlCommands As List(Of ColumnURLCommand)
            Get
                Return LayoutItem.GetEditor().UrlCommands
            End Get
            Set(ByVal value As List(Of ColumnURLCommand))

            End Set
        End Property

#End Region

        <CustomDisplayName("Editor")>
        Public ReadOnly Property Editor() As velvatixButtonEdit
            Get
                ' Unlike GetEditor, this uses CType. A hosted control of another type throws
                ' InvalidCastException instead of giving Nothing, while a wrapped object that is
                ' not this layout item type gives Nothing.
                Dim li As velvatixButtonEditLayoutItem = TryCast(Me.WrappedObject, velvatixButtonEditLayoutItem)
                Return If(li Is Nothing, Nothing, CType(li.Control, velvatixButtonEdit))
            End Get
        End Property
        ''' <summary>
        ''' Returns a fresh wrapper of the same type; nothing from this instance is carried over.
        ''' </summary>
        Public Overrides Function Clone() As BasePropertyGridObjectWrapper
            Return New velvatixButtonEditLayoutItemProperties()
        End Function

    End Class

    ''' <summary>
    ''' The attribute names Register as the shared method the DevExpress tooling calls to register
    ''' this repository item.
    ''' </summary>
    <DevExpress.XtraEditors.Registrator.UserRepositoryItem("Register")>
    Public Class riButtonEdit
        Inherits RepositoryItemButtonEdit

        ''' <summary>
        ''' The shared constructor runs before the first use of the type, so the editor is
        ''' registered before any riButtonEdit is created.
        ''' </summary>
        Shared Sub New()
            Register()
        End Sub

        ''' <summary>
        ''' The same name is the key in the registration and the value EditorTypeName returns. The
        ''' two must match for the registered editor to be found.
        ''' </summary>
        Friend Const EditorName As String = "riButtonEdit"
        ''' <summary>
        ''' This field is set by the CellInfo constructor and copied across in Assign. The
        ''' parameterless constructor leaves it Nothing.
        ''' </summary>
        Friend _cellInfo As CellInfo
        Public Sub New()

        End Sub

        Public Sub New(ByVal info As CellInfo)
            Me._cellInfo = info
        End Sub

        Public Shared Sub Register()
            ' Maps the name to velvatixButtonEdit with the standard button-edit view info and
            ' painter. Grids and repositories then create a velvatixButtonEdit for this repository
            ' item.
            DevExpress.XtraEditors.Registrator.EditorRegistrationInfo.Default.Editors.Add(New DevExpress.XtraEditors.Registrator.EditorClassInfo(EditorName, GetType(velvatixButtonEdit), GetType(riButtonEdit), GetType(DevExpress.XtraEditors.ViewInfo.ButtonEditViewInfo), New DevExpress.XtraEditors.Drawing.ButtonEditPainter(), True, DevExpress.XtraEditors.Registrator.EditImageIndexes.ButtonEdit))
        End Sub

        Public Overrides ReadOnly Property EditorTypeName() As String
            Get
                Return EditorName
            End Get
        End Property


        ''' <summary>
        ''' The base call copies the standard button-edit settings. The cell info is copied only
        ''' when the source is also an riButtonEdit; any other repository item leaves the current
        ''' value in place.
        ''' </summary>
        Public Overrides Sub Assign(ByVal item As RepositoryItem)
            MyBase.Assign(item)
            Dim source As riButtonEdit = TryCast(item, riButtonEdit)
            If source IsNot Nothing Then
                Me._cellInfo = source._cellInfo
            End If
        End Sub

    End Class


End Namespace
