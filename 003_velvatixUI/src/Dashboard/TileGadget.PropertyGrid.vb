' Exposes a tile dashboard gadget's settings to a property grid by wrapping a TileGadgetLayoutItem
' and forwarding every property read and write to it. Depending on the property, the value is kept
' on the layout item itself, in a field of the gadget object that GetGadget() returns, or on that
' gadget's TileControl1. String setters pass the incoming value through StrUtilities.Nz with
' String.Empty as the fallback before storing it. The attributes decide how the grid shows each
' member: the Category prefixes sort the groups, TypeConverter picks the conversion type, and
' DefaultValue marks the baseline value. Every property except Tile dereferences GadgetLayoutItem
' without a check, so WrappedObject must already hold a TileGadgetLayoutItem before the grid reads
' any of them.
Imports System.Windows.Forms
Imports System.ComponentModel
Imports DevExpress.Utils
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraLayout
Imports velvatix.Helper
Imports System.Drawing


Namespace Dashboard
    ''' <summary>
    ''' Grid-facing wrapper for a single tile gadget layout item; it holds no state of its own, so
    ''' every value shown comes live from the wrapped item and its gadget.
    ''' </summary>
    Public Class TileGadgetLayoutItemProperties
        Inherits BasePropertyGridObjectWrapper

        ''' <summary>
        ''' Browsable(False) keeps this typed accessor out of the grid; the other members use it to
        ''' reach the item.
        ''' </summary>
        <Browsable(False)>
        Public ReadOnly Property GadgetLayoutItem() As TileGadgetLayoutItem
            Get
                ' TryCast yields Nothing when WrappedObject is unset or is another type, and the
                ' members below then fail with a NullReferenceException on first use.
                Return TryCast(WrappedObject, TileGadgetLayoutItem)
            End Get
        End Property

#Region "Tile"

        ''' <summary>
        ''' Gives the grid the gadget's TileControl1 object under its own category, so the control's
        ''' own members can be inspected there.
        ''' </summary>
        <Category("9.Tile Control")>
        Public ReadOnly Property Tile() As DevExpress.XtraEditors.TileControl
            Get
                ' Unlike the other members, this one checks the cast itself, so the grid can read
                ' it even while no tile gadget is wrapped.
                Dim gadget As TileGadgetLayoutItem = TryCast(WrappedObject, TileGadgetLayoutItem)
                ' Returns Nothing instead of throwing when the wrapped object is not a
                ' TileGadgetLayoutItem.
                Return If(gadget IsNot Nothing, gadget.GetGadget().TileControl1, Nothing)
            End Get
        End Property

#End Region

        <Category(".GadgetCode"), Description("Gadget code is used to identify datasource. So another button gadget can explicitly point out which data is going to be processed. " +
                                              "Ex. phoebus://Form?id=ABC&gadget=Grid1 -> send all data of gadget Grid1 to a new form ABC.")>
        Public Property GadgetCode() As String
            Get
                ' Reads the code straight from the gadget field, so the grid always shows the
                ' value currently stored on the gadget.
                Return GadgetLayoutItem.GetGadget()._gadgetCode
            End Get
            Set(ByVal value As String)
                ' Nz swaps Nothing for String.Empty, so a value the grid clears is saved as an
                ' empty string.
                GadgetLayoutItem.GetGadget()._gadgetCode = StrUtilities.Nz(value, String.Empty)
            End Set
        End Property

        <Category(".Title"), Description("The Gadget title")>
        Public Property Title() As String
            Get
                Return GadgetLayoutItem.GetGadget()._title
            End Get
            Set(ByVal value As String)
                ' Same Nothing-to-empty handling as GadgetCode; the title is kept on the gadget,
                ' not on the layout item.
                GadgetLayoutItem.GetGadget()._title = StrUtilities.Nz(value, String.Empty)
            End Set
        End Property


        ''' <summary>
        ''' Kept on the layout item rather than on the gadget; TemplateNameConverter handles how the
        ''' grid converts this string, and the value is passed on unchanged, without the Nz step.
        ''' </summary>
        <Category("1.Template"), Description("The Gadget Template"), TypeConverter(GetType(TemplateNameConverter))>
        Public Property Template() As String
            Get
                Return GadgetLayoutItem.Template
            End Get
            Set(ByVal value As String)
                GadgetLayoutItem.Template = value
            End Set
        End Property

        ''' <summary>
        ''' Also stored on the layout item and passed through unchanged; TemplateNameRangeConverter
        ''' sits between the grid text and the stored string.
        ''' </summary>
        <Category("2.Display Range"), Description("The Gadget Display range"), TypeConverter(GetType(TemplateNameRangeConverter))>
        Public Property DisplayRange() As System.String
            Get
                Return GadgetLayoutItem.DisplayRange
            End Get
            Set(ByVal value As String)
                GadgetLayoutItem.DisplayRange = value
            End Set

        End Property

#Region "Data Binding"

        ''' <summary>
        ''' Every property in this category follows one pattern:
        ''' ColumnNameNameConverter_ForTileGadget converts the grid text, and the result goes into a
        ''' matching underscore field on the gadget.
        ''' </summary>
        <Category("3.Column Mapping"), Description("The Gadget Display range"), TypeConverter(GetType(ColumnNameNameConverter_ForTileGadget))>
        Public Property Id() As System.String
            Get
                Return GadgetLayoutItem.GetGadget()._id
            End Get
            Set(ByVal value As String)
                ' A Nothing from the grid is stored as String.Empty, so code that reads these
                ' fields sees an empty string rather than Nothing.
                GadgetLayoutItem.GetGadget()._id = StrUtilities.Nz(value, String.Empty)
            End Set
        End Property

        <Category("3.Column Mapping"), Description("The Gadget Display range"), TypeConverter(GetType(ColumnNameNameConverter_ForTileGadget))>
        Public Property Code() As System.String
            Get
                Return GadgetLayoutItem.GetGadget()._code
            End Get
            Set(ByVal value As String)
                GadgetLayoutItem.GetGadget()._code = StrUtilities.Nz(value, String.Empty)
            End Set
        End Property

        <Category("3.Column Mapping"), Description("The Gadget Display range"), TypeConverter(GetType(ColumnNameNameConverter_ForTileGadget))>
        Public Property TileGroup() As System.String
            Get
                Return GadgetLayoutItem.GetGadget()._tileGroup
            End Get
            Set(ByVal value As String)
                GadgetLayoutItem.GetGadget()._tileGroup = StrUtilities.Nz(value, String.Empty)
            End Set
        End Property

        <Category("3.Column Mapping"), Description("The Gadget Display range"), TypeConverter(GetType(ColumnNameNameConverter_ForTileGadget))>
        Public Property Command() As System.String
            Get
                Return GadgetLayoutItem.GetGadget()._command
            End Get
            Set(ByVal value As String)
                GadgetLayoutItem.GetGadget()._command = StrUtilities.Nz(value, String.Empty)
            End Set
        End Property

        ''' <summary>
        ''' Despite its name this is a plain string kept on the gadget, and it is handled exactly
        ''' like the other mapped fields.
        ''' </summary>
        <Category("3.Column Mapping"), Description("The Gadget Display range"), TypeConverter(GetType(ColumnNameNameConverter_ForTileGadget))>
        Public Property SecurityKey() As System.String
            Get
                Return GadgetLayoutItem.GetGadget()._securityKey
            End Get
            Set(ByVal value As String)
                GadgetLayoutItem.GetGadget()._securityKey = StrUtilities.Nz(value, String.Empty)
            End Set
        End Property

        <Category("3.Column Mapping"), Description("The Gadget Display range"), TypeConverter(GetType(ColumnNameNameConverter_ForTileGadget))>
        Public Property DataAccessGroup() As System.String
            Get
                Return GadgetLayoutItem.GetGadget()._dataAccessGroup
            End Get
            Set(ByVal value As String)
                GadgetLayoutItem.GetGadget()._dataAccessGroup = StrUtilities.Nz(value, String.Empty)
            End Set
        End Property

        ''' <summary>
        ''' ForeColor and BackColor here are strings stored on the gadget, unrelated to the
        ''' Color-typed ForeColor and BackColor of the wrapped control or of this wrapper.
        ''' </summary>
        <Category("3.Column Mapping"), Description("The Gadget Display range"), TypeConverter(GetType(ColumnNameNameConverter_ForTileGadget))>
        Public Property ForeColor() As System.String
            Get
                Return GadgetLayoutItem.GetGadget()._foreColor
            End Get
            Set(ByVal value As String)
                GadgetLayoutItem.GetGadget()._foreColor = StrUtilities.Nz(value, String.Empty)
            End Set
        End Property

        <Category("3.Column Mapping"), Description("The Gadget Display range"), TypeConverter(GetType(ColumnNameNameConverter_ForTileGadget))>
        Public Property BackColor() As System.String
            Get
                Return GadgetLayoutItem.GetGadget()._backColor
            End Get
            Set(ByVal value As String)
                GadgetLayoutItem.GetGadget()._backColor = StrUtilities.Nz(value, String.Empty)
            End Set
        End Property

        ''' <summary>
        ''' Declared as a String, this Text property goes to the gadget's _text field and not to any
        ''' control's Text.
        ''' </summary>
        <Category("3.Column Mapping"), Description("The Gadget Display range"), TypeConverter(GetType(ColumnNameNameConverter_ForTileGadget))>
        Public Property Text() As System.String
            Get
                Return GadgetLayoutItem.GetGadget()._text
            End Get
            Set(ByVal value As String)
                GadgetLayoutItem.GetGadget()._text = StrUtilities.Nz(value, String.Empty)
            End Set
        End Property

        <Category("3.Column Mapping"), Description("The Gadget Display range"), TypeConverter(GetType(ColumnNameNameConverter_ForTileGadget))>
        Public Property ImageId() As System.String
            Get
                Return GadgetLayoutItem.GetGadget()._imageId
            End Get
            Set(ByVal value As String)
                GadgetLayoutItem.GetGadget()._imageId = StrUtilities.Nz(value, String.Empty)
            End Set
        End Property

        <Category("3.Column Mapping"), Description("The Gadget Display range"), TypeConverter(GetType(ColumnNameNameConverter_ForTileGadget))>
        Public Property TextA1() As System.String
            Get
                Return GadgetLayoutItem.GetGadget()._textA1
            End Get
            Set(ByVal value As String)
                GadgetLayoutItem.GetGadget()._textA1 = StrUtilities.Nz(value, String.Empty)
            End Set
        End Property

        <Category("3.Column Mapping"), Description("The Gadget Display range"), TypeConverter(GetType(ColumnNameNameConverter_ForTileGadget))>
        Public Property TextA2() As System.String
            Get
                Return GadgetLayoutItem.GetGadget()._textA2
            End Get
            Set(ByVal value As String)
                GadgetLayoutItem.GetGadget()._textA2 = StrUtilities.Nz(value, String.Empty)
            End Set
        End Property

        <Category("3.Column Mapping"), Description("The Gadget Display range"), TypeConverter(GetType(ColumnNameNameConverter_ForTileGadget))>
        Public Property TextB1() As System.String
            Get
                Return GadgetLayoutItem.GetGadget()._textB1
            End Get
            Set(ByVal value As String)
                GadgetLayoutItem.GetGadget()._textB1 = StrUtilities.Nz(value, String.Empty)
            End Set
        End Property

        <Category("3.Column Mapping"), Description("The Gadget Display range"), TypeConverter(GetType(ColumnNameNameConverter_ForTileGadget))>
        Public Property TextB2() As System.String
            Get
                Return GadgetLayoutItem.GetGadget()._textB2
            End Get
            Set(ByVal value As String)
                GadgetLayoutItem.GetGadget()._textB2 = StrUtilities.Nz(value, String.Empty)
            End Set
        End Property

        ''' <summary>
        ''' Tile size is kept as a string from the column converter; this wrapper never parses or
        ''' checks it.
        ''' </summary>
        <Category("3.Column Mapping"), Description("The Gadget Display range"), TypeConverter(GetType(ColumnNameNameConverter_ForTileGadget))>
        Public Property TileSize() As System.String
            Get
                Return GadgetLayoutItem.GetGadget()._tileSize
            End Get
            Set(ByVal value As String)
                GadgetLayoutItem.GetGadget()._tileSize = StrUtilities.Nz(value, String.Empty)
            End Set
        End Property


#End Region
#Region "3.Appearance "

        ''' <summary>
        ''' Stored on the layout item; the DefaultValue of NoBorder is the value the grid treats as
        ''' the default for reset and for showing changes.
        ''' </summary>
        <Category("3.Appearance"), DefaultValue(BorderStyles.NoBorder), Description("Border style")>
        Public Property BorderStyle() As BorderStyles
            Get
                Return GadgetLayoutItem.BorderStyle
            End Get
            Set(value As BorderStyles)
                GadgetLayoutItem.BorderStyle = value
            End Set
        End Property
        ''' <summary>
        ''' From here on, most appearance members write straight to TileControl1, so the value is
        ''' kept on the live control rather than in a gadget field.
        ''' </summary>
        <Category("3.Appearance"), DefaultValue(System.Windows.Forms.Orientation.Horizontal), Description("Orientation")>
        Public Property Orientation() As System.Windows.Forms.Orientation
            Get
                Return GadgetLayoutItem.GetGadget().TileControl1.Orientation
            End Get
            Set(value As System.Windows.Forms.Orientation)
                GadgetLayoutItem.GetGadget().TileControl1.Orientation = value
            End Set
        End Property
        ''' <summary>
        ''' Forwards the scroll mode to the control with no extra handling, and ScrollBar is marked
        ''' as the default.
        ''' </summary>
        <Category("3.Appearance"), DefaultValue(TileControlScrollMode.ScrollBar), Description("Orientation")>
        Public Property ScrollMode() As TileControlScrollMode
            Get
                Return GadgetLayoutItem.GetGadget().TileControl1.ScrollMode
            End Get
            Set(value As TileControlScrollMode)
                GadgetLayoutItem.GetGadget().TileControl1.ScrollMode = value
            End Set
        End Property
        ''' <summary>
        ''' Sets the horizontal alignment of content inside TileControl1; HorzAlignment.Default is
        ''' the declared baseline.
        ''' </summary>
        <Category("3.Appearance"), DefaultValue(HorzAlignment.Default), Description("Horizontal Alignment")>
        Public Property AlignmentH() As HorzAlignment
            Get
                Return GadgetLayoutItem.GetGadget().TileControl1.HorizontalContentAlignment
            End Get
            Set(value As HorzAlignment)
                GadgetLayoutItem.GetGadget().TileControl1.HorizontalContentAlignment = value
            End Set
        End Property

        ''' <summary>
        ''' Vertical counterpart of AlignmentH, also written directly to TileControl1.
        ''' </summary>
        <Category("3.Appearance"), DefaultValue(DevExpress.Utils.VertAlignment.Default), Description("Vertical Alignment")>
        Public Property AlignmentV() As VertAlignment
            Get
                Return GadgetLayoutItem.GetGadget().TileControl1.VerticalContentAlignment
            End Get
            Set(value As VertAlignment)
                GadgetLayoutItem.GetGadget().TileControl1.VerticalContentAlignment = value
            End Set
        End Property

        ''' <summary>
        ''' Toggles whether TileControl1 shows group captions, with False declared as the default.
        ''' </summary>
        <Category("3.Appearance"), DefaultValue(False), Description("Show title of the group")>
        Public Property ShowGroupText() As Boolean
            Get
                Return GadgetLayoutItem.GetGadget().TileControl1.ShowGroupText
            End Get
            Set(value As Boolean)
                GadgetLayoutItem.GetGadget().TileControl1.ShowGroupText = value
            End Set
        End Property

        ''' <summary>
        ''' Passes the flag straight to TileControl1.ShowText.
        ''' </summary>
        <Category("3.Appearance"), DefaultValue(False), Description("Vertical Alignment")>
        Public Property ShowText() As Boolean
            Get
                Return GadgetLayoutItem.GetGadget().TileControl1.ShowText
            End Get
            Set(value As Boolean)
                GadgetLayoutItem.GetGadget().TileControl1.ShowText = value
            End Set
        End Property


        ''' <summary>
        ''' Has no DefaultValue, so the grid has no declared baseline to compare the image against;
        ''' the Image object is handed to TileControl1 as given.
        ''' </summary>
        <Category("3.Appearance"), Description("Background Image")>
        Public Property BackGroundImage() As Image
            Get
                Return GadgetLayoutItem.GetGadget().TileControl1.BackgroundImage
            End Get
            Set(value As Image)
                GadgetLayoutItem.GetGadget().TileControl1.BackgroundImage = value
            End Set
        End Property
#End Region
#Region "5. Commands"

        ''' <summary>
        ''' Keeps the command string on the gadget; nothing here parses or runs it.
        ''' </summary>
        <Category("5. Commands"), Description("Phoebus command, run when user select a record")>
        Public Property SelectCommand() As String
            Get
                Return GadgetLayoutItem.GetGadget()._selectCommand
            End Get
            Set(ByVal value As String)
                ' Normalised with Nz like the other gadget strings, so a cleared command is stored
                ' as String.Empty.
                GadgetLayoutItem.GetGadget()._selectCommand = StrUtilities.Nz(value, String.Empty)
            End Set
        End Property

        <Category("5. Commands"), Description("Phoebus command, run when user double click a record")>
        Public Property DoubleClickCommand() As String
            Get
                Return GadgetLayoutItem.GetGadget()._doubleClickCommand
            End Get
            Set(ByVal value As String)
                ' Same storage and Nothing-to-empty rule as SelectCommand, in a separate field for
                ' double clicks.
                GadgetLayoutItem.GetGadget()._doubleClickCommand = StrUtilities.Nz(value, String.Empty)
            End Set
        End Property

#End Region

        ''' <summary>
        ''' Satisfies the base wrapper's Clone contract by returning a brand-new
        ''' TileGadgetLayoutItemProperties.
        ''' </summary>
        Public Overrides Function Clone() As BasePropertyGridObjectWrapper
            ' No state from this instance, the wrapped object included, is passed to the new
            ' wrapper here, so the copy only becomes usable once something assigns a tile gadget
            ' to it.
            Return New TileGadgetLayoutItemProperties()
        End Function


    End Class


End Namespace
