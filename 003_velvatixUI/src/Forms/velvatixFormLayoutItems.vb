' Exposes two kinds of layout item to a property grid: a radio-group item and an
' SLookupLayoutItem, each behind a BasePropertyGridObjectWrapper subclass. Each class finds its
' item by casting WrappedObject on every access, so a wrapped object must be set before the grid
' reads any property. The numbered Category prefixes make the grid's alphabetical category sort
' follow the numeric order. Setters push values straight into the item, its editor or its control,
' and a few of them turn Nothing into an empty value first.
Imports System.Runtime.CompilerServices
Imports DevExpress.XtraSpreadsheet
Imports velvatix.Helper
Imports System.ComponentModel
Imports DevExpress.XtraLayout
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.Utils

Namespace Forms
    ''' <summary>
    ''' Property-grid wrapper for a velvatixRadioLayoutItem. Each property reads and writes the
    ''' wrapped item or its editor directly, so grid edits apply to the live form at once.
    ''' </summary>
    Public Class velvatixRadioLayoutItemProperties
        Inherits BasePropertyGridObjectWrapper
        ''' <summary>
        ''' This is recomputed on every access. It is Nothing when the wrapped object is another
        ''' type, and every property below that goes through it then throws NullReferenceException.
        ''' </summary>
        Protected ReadOnly Property LayoutItem As velvatixRadioLayoutItem
            Get
                Return TryCast(WrappedObject, velvatixRadioLayoutItem)
            End Get
        End Property


        <Category("2.Caption"), Description("The textbox appearance")>
        Public Property AppearanceItemCaption() As AppearanceObject
            Get
                Return LayoutItem.AppearanceItemCaption
            End Get
            Set(ByVal value As AppearanceObject)
                ' A Nothing value resets the caption by assigning empty defaults. The item keeps
                ' the same appearance instance instead of getting a new one.
                If value Is Nothing Then
                    LayoutItem.AppearanceItemCaption.Assign(AppearanceDefault.Empty)
                Else
                    LayoutItem.AppearanceItemCaption.Assign(value)
                End If
            End Set
        End Property

        <Category("2.Caption"), Description("The textbox appearance")>
        Public Property Image() As System.Drawing.Image
            Get
                Return LayoutItem.Image
            End Get
            Set(value As System.Drawing.Image)
                LayoutItem.Image = value
            End Set
        End Property

        <Category("3.TextBox"), Description("The textbox alignment")>
        Public Property ControlAlignment() As System.Drawing.ContentAlignment
            Get
                Return LayoutItem.ControlAlignment
            End Get
            Set(value As System.Drawing.ContentAlignment)
                LayoutItem.ControlAlignment = value
            End Set
        End Property

        <Category("5.Options Style"), Description("The options style")>
        Public Property Columns() As Integer
            Get
                ' Columns lives on the editor's Properties rather than on the layout item, so it
                ' has to go through GetEditor.
                Return LayoutItem.GetEditor.Properties.Columns
            End Get
            Set(value As Integer)
                LayoutItem.GetEditor.Properties.Columns = value
            End Set
        End Property

        <Category("5.Options Style"), Description("The options style")>
        Public Property TextToControlDistance() As Integer
            Get
                Return LayoutItem.TextToControlDistance
            End Get
            Set(value As Integer)
                LayoutItem.TextToControlDistance = value
            End Set
        End Property

        <Category("5.Options Style"), Description("The options style")>
        Public Property OptionsItems As RadioGroupItemCollection
            Get
                ' This returns the editor's live item collection, so items added or removed
                ' through the grid's collection editor change the radio group in place.
                Return LayoutItem.GetEditor.Properties.Items
            End Get
            Set(items As RadioGroupItemCollection)
            End Set
        End Property

        <Category("5.Check Style"), Description("The check box list")>
        Public Property Text() As String
            Get
                Return LayoutItem.GetEditor.Text
            End Get
            Set(value As String)
                ' The value passes through StrUtilities.Nz with String.Empty as the fallback
                ' before it reaches the editor.
                LayoutItem.GetEditor.Text = StrUtilities.Nz(value, String.Empty)
            End Set
        End Property

        Public ReadOnly Property Editor() As velvatixRadio
            Get
                ' This casts directly instead of using LayoutItem, so a wrapped object of another
                ' type gives Nothing rather than an exception.
                Dim item As velvatixRadioLayoutItem = TryCast(WrappedObject, velvatixRadioLayoutItem)
                If item IsNot Nothing Then
                    Return item.Control
                Else
                    Return Nothing
                End If
            End Get
        End Property

        Public Overrides Function Clone() As BasePropertyGridObjectWrapper
            ' Builds a new instance through the parameterless constructor; no state of this
            ' wrapper is handed to it.
            Return New velvatixRadioLayoutItemProperties()
        End Function
    End Class
    ''' <summary>
    ''' Slookup casts WrappedObject on each access and is Nothing for any other type, so every
    ''' property below except Clone then throws.
    ''' </summary>
    Public Class SlookupLayoutItemProperties
        Inherits BasePropertyGridObjectWrapper
        Public ReadOnly Property Slookup() As SLookupLayoutItem
            Get
                Return TryCast(WrappedObject, SLookupLayoutItem)
            End Get
        End Property

        <Description("The edit box control"), TypeConverter(GetType(velvatixEditorNamesConverter))>
        Public Property EditBox() As String
            Get
                Return Slookup.ListCode
            End Get
            Set
                ' The value is normalised before the comparison, so a Nothing from the grid is
                ' compared as the Nz fallback and is never stored as Nothing.
                Value = StrUtilities.Nz(Value, String.Empty)
                ' String.Equals compares ordinally and is case-sensitive. With ListCode "A",
                ' setting "A" does nothing, while setting "B" assigns it and then calls
                ' SettingsAfterRestoring. That call therefore runs only on a real change.
                If Not Value.Equals(Slookup.ListCode) Then
                    Slookup.ListCode = Value
                    Slookup.SettingsAfterRestoring()
                End If
            End Set
        End Property

        <Category("Read number to word"), Description("If this slookup is used for reading number to word. select language en,ru,vi")>
        Public Property Language As String
            Get
                Return Slookup.Language
            End Get
            Set
                ' The value is stored exactly as given, with no check against the languages listed
                ' in the description.
                Slookup.Language = Value
            End Set
        End Property
        <Category("Read number to word"), Description("If this slookup is used for reading money. Select currency unit. Ex Dollar")>
        Public Property Currency As String
            Get
                Return Slookup.Currency
            End Get
            Set
                Slookup.Currency = Value
            End Set
        End Property
        <Category("Read number to word"), Description("If this slookup is used for reading money. Select currency unit. Ex Cent")>
        Public Property SubCurrency As String
            Get
                Return Slookup.SubCurrency
            End Get
            Set
                Slookup.SubCurrency = Value
            End Set
        End Property
        <Description("The Text appearance")>
        Public Property TextAppearance() As LabelControlAppearanceObject
            Get
                ' The item's Control is cast to LabelControl, which throws InvalidCastException
                ' when it hosts a control of another type.
                Return CType(Slookup.Control, LabelControl).Appearance
            End Get
            Set(ByVal value As LabelControlAppearanceObject)
                ' AssignInternal copies the settings into the label's existing appearance object
                ' rather than replacing it.
                CType(Slookup.Control, LabelControl).Appearance.AssignInternal(value)
            End Set
        End Property
        Public Overrides Function Clone() As BasePropertyGridObjectWrapper
            Return New SlookupLayoutItemProperties()
        End Function
    End Class
End Namespace
