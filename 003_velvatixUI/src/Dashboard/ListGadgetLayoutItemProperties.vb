' Exposes a list gadget's settings in a property grid by wrapping a ListGadgetLayoutItem. Each
' property reads or writes either the layout item itself or the gadget returned by its GetGadget,
' so edits in the grid go straight into those objects and nothing is kept in this wrapper.
' Attributes give the grid each property's category, description, default value and type
' converter. Some setters write to two places so that the gadget's stored fields and its live
' WinExplorer view stay in step.
Imports System.ComponentModel
Imports DevExpress.XtraLayout
Imports velvatix.Helper.StrUtilities

Namespace Dashboard
Public Class ListGadgetLayoutItemProperties
    Inherits BasePropertyGridObjectWrapper

    <Browsable(False)> _
       Public ReadOnly Property GadgetLayoutItem() As ListGadgetLayoutItem
        Get
            ' Gives Nothing when the wrapped object is not a ListGadgetLayoutItem. Every property
            ' below except ExplorerView dereferences this result without a check, so they require
            ' that the wrapped object is of that type.
            Return TryCast(WrappedObject, ListGadgetLayoutItem)
        End Get
    End Property


    <CategoryAttribute("9.WinExplorer View")> _
    Public ReadOnly Property ExplorerView() As DevExpress.XtraGrid.Views.WinExplorer.WinExplorerView
        Get
            ' Unlike the other properties, this one checks the cast, so the grid gets Nothing
            ' rather than an exception when the wrapped object is of another type.
            Dim gadget = TryCast(WrappedObject, ListGadgetLayoutItem)
            If Not gadget Is Nothing Then
                Return gadget.GetGadget.WinExplorerView1
            End If
            Return Nothing
        End Get
    End Property


    <CategoryAttribute(".GadgetCode"), _
  DescriptionAttribute("Gadget code is used to identify datasource. So another button gadget can explicitly point out which data is going to be processed. Ex. phoebus://Form?id=ABC&gadget=Grid1 -> send all data of gadget Grid1 to a new form ABC.")> _
   Public Property GadgetCode() As String
        Get
            Return GadgetLayoutItem.GetGadget()._gadgetCode
        End Get
        Set(ByVal value As String)
            GadgetLayoutItem.GetGadget()._gadgetCode = Nz(value, String.Empty)
        End Set
    End Property

    <CategoryAttribute(".Title"), _
 DescriptionAttribute("The Gadget title")> _
 Public Property Title() As String
        Get
            Return GadgetLayoutItem.GetGadget()._title
        End Get
        Set(ByVal value As String)
            GadgetLayoutItem.GetGadget()._title = Nz(value, String.Empty)
        End Set
    End Property



    ''' <summary>
    ''' The named type converter sets how the grid converts and edits this string. The value itself
    ''' is stored on the layout item, not on the gadget.
    ''' </summary>
    <DescriptionAttribute("The Gadget Template"), _
     TypeConverterAttribute(GetType(TemplateNameConverter)), _
   CategoryAttribute("1.Template")> _
     Public Property Template() As String
        Get
            Return GadgetLayoutItem.Template
        End Get
        Set(ByVal value As String)
            GadgetLayoutItem.Template = value
        End Set
    End Property

    <DescriptionAttribute("The Gadget Display range"), _
     TypeConverterAttribute(GetType(TemplateNameRangeConverter)), _
       CategoryAttribute("2.Display Range")> _
   Public Property DisplayRange() As String
        Get
            Return GadgetLayoutItem.DisplayRange
        End Get
        Set(ByVal value As String)
            GadgetLayoutItem.DisplayRange = value
        End Set
    End Property


    <DescriptionAttribute("Phoebus command, run when user select a record"), _
        CategoryAttribute("4. Commands")> _
 Public Property SelectCommand() As String
        Get
            Return GadgetLayoutItem.GetGadget()._selectCommand
        End Get
        Set(ByVal value As String)
            GadgetLayoutItem.GetGadget()._selectCommand = Nz(value, String.Empty)
        End Set
    End Property

    <DefaultValueAttribute(DevExpress.XtraEditors.Controls.BorderStyles.NoBorder), _
        DescriptionAttribute("The Gadget border"), CategoryAttribute("3.Appearance")> _
     Public Property BorderStyle() As DevExpress.XtraEditors.Controls.BorderStyles
        Get
            Return GadgetLayoutItem.BorderStyle
        End Get
        Set(ByVal value As DevExpress.XtraEditors.Controls.BorderStyles)
            GadgetLayoutItem.BorderStyle = value
        End Set
    End Property


    ''' <summary>
    ''' The getter reads the live view, but the setter also stores the width in the gadget's
    ''' _ItemWidth field. For example, setting 250 updates both the field and the small-style item
    ''' width, so the two match afterwards.
    ''' </summary>
    <DefaultValueAttribute(300), _
    DescriptionAttribute("The width of small item"), CategoryAttribute("3.Appearance")> _
   Public Property SmallItemWidth() As Integer
        Get
            Return GadgetLayoutItem.GetGadget().WinExplorerView1.OptionsViewStyles.Small.ItemWidth
        End Get
        Set(ByVal value As Integer)
            GadgetLayoutItem.GetGadget()._ItemWidth = value
            GadgetLayoutItem.GetGadget().WinExplorerView1.OptionsViewStyles.Small.ItemWidth = value
        End Set
    End Property


    ''' <summary>
    ''' The getter reads only the layout item, while the setter also records the style in the
    ''' gadget's _displayMode, which keeps the two values equal.
    ''' </summary>
    <CategoryAttribute("3.Appearance"), _
    DefaultValueAttribute(DevExpress.XtraGrid.Views.WinExplorer.WinExplorerViewStyle.Default), _
   DescriptionAttribute("The list ViewStyle")> _
   Public Property ViewStyle() As DevExpress.XtraGrid.Views.WinExplorer.WinExplorerViewStyle
        Get
            Return GadgetLayoutItem.ViewStyle
        End Get
        Set(ByVal value As DevExpress.XtraGrid.Views.WinExplorer.WinExplorerViewStyle)
            GadgetLayoutItem.GetGadget()._displayMode = value
            GadgetLayoutItem.ViewStyle = value
        End Set
    End Property


    ''' <summary>
    ''' These column properties share one converter and are passed straight through to the layout
    ''' item.
    ''' </summary>
    <TypeConverterAttribute(GetType(ColumnNameNameConverter_ForListGadget)), _
        DescriptionAttribute("The Description"), CategoryAttribute("3.Appearance")> _
    Public Property DescriptionColumn() As String
        Get
            Return GadgetLayoutItem.DescriptionColumn
        End Get
        Set(ByVal value As String)
            GadgetLayoutItem.DescriptionColumn = value
        End Set
    End Property

    <TypeConverterAttribute(GetType(ColumnNameNameConverter_ForListGadget)), _
       DescriptionAttribute("The TextColumn"), CategoryAttribute("3.Appearance")> _
      Public Property TextColumn() As String
        Get
            Return GadgetLayoutItem.TextColumn
        End Get
        Set(ByVal value As String)
            GadgetLayoutItem.TextColumn = value
        End Set
    End Property

    <TypeConverterAttribute(GetType(ColumnNameNameConverter_ForListGadget)), _
       DescriptionAttribute("The GroupColumn"), CategoryAttribute("3.Appearance")> _
   Public Property GroupColumn() As String
        Get
            Return GadgetLayoutItem.GroupColumn
        End Get
        Set(ByVal value As String)
            GadgetLayoutItem.GroupColumn = value
        End Set
    End Property


    <TypeConverterAttribute(GetType(ColumnNameNameConverter_ForListGadget)), _
    DescriptionAttribute("The column, containing the file name (recommend 256x256). Require close gadget and reopen gadget again"), _
    CategoryAttribute("3.Appearance - Images")> _
   Public Property ImageName() As String
        Get
            ' Only _ExtraLarge is reported. It matches the other three sizes as long as they are
            ' changed only through this setter.
            Return GadgetLayoutItem.GetGadget._ExtraLarge
        End Get
        Set(ByVal value As String)
            ' One column name is used for all four image sizes. For example, setting "Photo"
            ' writes it to _ExtraLarge, _Large, _Medium and _Small, while setting the current
            ' value again writes nothing. As the description says, the gadget has to be reopened
            ' to show the change.
            If GadgetLayoutItem.GetGadget._ExtraLarge <> value Then
                GadgetLayoutItem.GetGadget._ExtraLarge = value
                GadgetLayoutItem.GetGadget._Large = value
                GadgetLayoutItem.GetGadget._Medium = value
                GadgetLayoutItem.GetGadget._Small = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Hands back a wrapper built with no arguments, so no wrapped object or setting is passed over
    ''' from this instance.
    ''' </summary>
    Public Overrides Function Clone() As DevExpress.XtraLayout.BasePropertyGridObjectWrapper
        Return New ListGadgetLayoutItemProperties()
    End Function
End Class
End Namespace
