' Adapts a grid-layout gadget's layout item for editing in the property grid. Each property reads
' and writes through GadgetLayoutItem. Some values land on the layout item itself (Template,
' DisplayRange, BorderStyle, ShowNavigator); the rest land on the gadget it holds, in its string
' fields and its LayoutView1 options. Strings bound for gadget fields pass through StrUtilities.Nz
' with String.Empty as the fallback, while values for the layout item are handed over as given.
Imports System.ComponentModel
Imports DevExpress.XtraGrid.Views.Layout
Imports DevExpress.XtraLayout
Imports DevExpress.XtraEditors.Controls
Imports velvatix.Helper
Imports Csla

Namespace Dashboard
Public Class GridLVGadgetLayoutItemProperties
    Inherits BasePropertyGridObjectWrapper
    ''' <summary>
    ''' TryCast gives Nothing when WrappedObject is not a GridLVGadgetLayoutItem; every property
    ''' below dereferences this without a check, so they throw NullReferenceException until a
    ''' matching object is wrapped.
    ''' </summary>
    Public ReadOnly Property GadgetLayoutItem As GridLVGadgetLayoutItem
        Get
            Return TryCast(Me.WrappedObject, GridLVGadgetLayoutItem)
        End Get
    End Property

#Region " methods map"
    ''' <summary>
    ''' The numeric and dot prefixes on Category names decide the order of the groups when the grid
    ''' sorts them by name. This property hands out the gadget's live LayoutView1: the reference
    ''' cannot be replaced, only the view reached through it.
    ''' </summary>
    <System.ComponentModel.Category("9.GridView View")>
    Public ReadOnly Property LayoutView As DevExpress.XtraGrid.Views.Layout.LayoutView
        Get
            Return Me.GadgetLayoutItem.GetGadget.LayoutView1
        End Get
    End Property

    <Category(".GadgetCode")>
    <Description("Gadget code is used to identify datasource. So another button gadget can explicitly point out which data is going to be processed. Ex. phoebus://Form?id=ABC&gadget=Grid1 -> send all data of gadget Grid1 to a new form ABC.")>
    Public Property GadgetCode As String
        Get
            Return Me.GadgetLayoutItem.GetGadget._gadgetCode
        End Get
        Set(value As String)
            Me.GadgetLayoutItem.GetGadget._gadgetCode = StrUtilities.Nz(value, String.Empty)
        End Set
    End Property
    <Description("The Gadget title")>
    <Category(".Title")>
    Public Property Title As String
        Get
            Return Me.GadgetLayoutItem.GetGadget._title
        End Get
        Set(value As String)
            Me.GadgetLayoutItem.GetGadget._title = StrUtilities.Nz(value, String.Empty)
        End Set
    End Property
    ''' <summary>
    ''' Template and DisplayRange use TypeConverter classes for their text in the grid and are
    ''' stored on the layout item, not on the gadget.
    ''' </summary>
    <Category("1.Template")>
    <Description("The Gadget Template")>
    <TypeConverter(GetType(TemplateNameConverter))>
    Public Property Template As String
        Get
            Return Me.GadgetLayoutItem.Template
        End Get
        Set(value As String)
            Me.GadgetLayoutItem.Template = value
        End Set
    End Property
    <Category("2.Display Range")>
    <Description("The Gadget Display range")>
    <TypeConverter(GetType(TemplateNameRangeConverter))>
    Public Property DisplayRange As String
        Get
            Return Me.GadgetLayoutItem.DisplayRange
        End Get
        Set(value As String)
            Me.GadgetLayoutItem.DisplayRange = value
        End Set
    End Property
    ''' <summary>
    ''' ImageColumn sits in the same Display Range group but, unlike DisplayRange, is kept on the
    ''' gadget as _ImageColumnName.
    ''' </summary>
    <Description("Image column")>
    <Category("2.Display Range")>
    <TypeConverter(GetType(ColumnNameNameConverter_ForGridLVGadget))>
    Public Property ImageColumn As String
        Get
            Return Me.GadgetLayoutItem.GetGadget._ImageColumnName
        End Get
        Set(value As String)
            Me.GadgetLayoutItem.GetGadget._ImageColumnName = StrUtilities.Nz(value, String.Empty)
        End Set
    End Property

    ''' <summary>
    ''' DefaultValue(0) lets the grid treat the enum member with value 0 as the default, so only
    ''' other borders show as changed and Reset returns to it.
    ''' </summary>
    <System.ComponentModel.DefaultValue(0)>
    <Category("3.Appearance")>
    <Description("The Gadget border")>
    Public Property BorderStyle As BorderStyles
        Get
            Return Me.GadgetLayoutItem.BorderStyle
        End Get
        Set(ByVal value As BorderStyles)
            Me.GadgetLayoutItem.BorderStyle = value
        End Set
    End Property
    <Description("The Gadget ShowFindPanel")>
    <Category("3.Appearance")>
    Public Property ShowFindPanel As Boolean
        Get
            Return Me.GadgetLayoutItem.GetGadget.LayoutView1.IsFindPanelVisible
        End Get
        Set(value As Boolean)
            ' Acts only when the requested state differs from IsFindPanelVisible, so assigning the
            ' current value leaves the panel as it is.
            If Me.GadgetLayoutItem.GetGadget.LayoutView1.IsFindPanelVisible <> value Then
                If value = True Then
                    Me.GadgetLayoutItem.GetGadget.LayoutView1.ShowFindPanel()
                    Me.GadgetLayoutItem.GetGadget.LayoutView1.ShowFindPanel()
                Else
                    Me.GadgetLayoutItem.GetGadget.LayoutView1.HideFindPanel()
                End If
            End If
        End Set
    End Property
    <Category("3.Appearance")>
    <Description("The Gadget LayoutView mode")>
    Public Property ViewMode As LayoutViewMode
        Get
            ' ViewMode, ScrollVisibility, ShowHeaderPanel and ShowCardCaption write straight into
            ' LayoutView1's option objects, so the live view changes at once and nothing is kept
            ' on the layout item, unlike ShowNavigator and BorderStyle.
            Return Me.GadgetLayoutItem.GetGadget.LayoutView1.OptionsView.ViewMode
        End Get
        Set(value As LayoutViewMode)
            Me.GadgetLayoutItem.GetGadget.LayoutView1.OptionsView.ViewMode = value
        End Set
    End Property

    <Description("The Gadget ShowNavigator")>
    <Category("3.Appearance")>
    Public Property ShowNavigator As Boolean
        Get
            Return Me.GadgetLayoutItem.ShowNavigator
        End Get
        Set(ByVal value As Boolean)
            Me.GadgetLayoutItem.ShowNavigator = value
        End Set
    End Property
    <Category("3.Appearance")>
    <Description("The Gadget Scrollbar")>
    Public Property ScrollVisibility As DevExpress.XtraGrid.Views.Base.ScrollVisibility
        Get
            Return Me.GadgetLayoutItem.GetGadget.LayoutView1.OptionsBehavior.ScrollVisibility
        End Get
        Set(value As DevExpress.XtraGrid.Views.Base.ScrollVisibility)
            Me.GadgetLayoutItem.GetGadget.LayoutView1.OptionsBehavior.ScrollVisibility = value
        End Set
    End Property

    Public Overrides Function Clone() As BasePropertyGridObjectWrapper
        ' Builds a fresh wrapper with the default constructor; nothing from this instance,
        ' including the wrapped item, is passed to it.
        Return New GridLVGadgetLayoutItemProperties

    End Function

    <Description("Show header panel")>
    <Category("3.Appearance")>
    Public Property ShowHeaderPanel As Boolean
        Get
            Return Me.GadgetLayoutItem.GetGadget.LayoutView1.OptionsView.ShowHeaderPanel
        End Get
        Set(value As Boolean)
            Me.GadgetLayoutItem.GetGadget.LayoutView1.OptionsView.ShowHeaderPanel = value
        End Set
    End Property

    <Description("Show card caption")>
    <Category("3.Appearance")>
    Public Property ShowCardCaption As Boolean
        Get
            Return Me.GadgetLayoutItem.GetGadget.LayoutView1.OptionsView.ShowCardCaption
        End Get
        Set(value As Boolean)
            Me.GadgetLayoutItem.GetGadget.LayoutView1.OptionsView.ShowCardCaption = value
        End Set
    End Property
#End Region

#Region " Commands"
    <Description("Phoebus command, run when user select a record")>
    <Category("4. Commands")>
    Public Property SelectCommand As String
        Get
            ' Backs the gadget's _selectCommand field; the hyperlink gadget in this namespace runs
            ' its field of that name through PrepareAndRunCommand when its link opens.
            Return Me.GadgetLayoutItem.GetGadget._selectCommand
        End Get
        Set(ByVal value As String)
            Me.GadgetLayoutItem.GetGadget._selectCommand = StrUtilities.Nz(value, String.Empty)
        End Set
    End Property
#End Region
End Class
End Namespace
