' Defines a layout item that hosts a SpreadsheetControl, plus a property-grid wrapper that
' surfaces some of that control's view options. Every wrapper property resolves the control again
' on each access: it casts WrappedObject to the item and then calls GetEditor, so each change goes
' straight to the live control. The chain can fail in two places: a wrapped object of another
' type, or an item whose Control is not a SpreadsheetControl. The SpreadSheet property turns both
' into Nothing, while the Appearance properties throw.
Imports System.Runtime.CompilerServices
Imports DevExpress.XtraSpreadsheet
Imports velvatix.Helper
Imports System.ComponentModel
Imports DevExpress.XtraLayout
Imports DevExpress.XtraEditors

Namespace Forms
    Public Class velvatixSpreadSheetLayoutItem
        Inherits LayoutControlItem

        ''' <summary>
        ''' Returns Nothing when the item hosts no control or a control of another type, because
        ''' TryCast never throws.
        ''' </summary>
        Public Function GetEditor() As SpreadsheetControl
            Return TryCast(Control, SpreadsheetControl)
        End Function

    End Class
    Public Class velvatixSpreadSheetLayoutItemProperties
        Inherits BasePropertyGridObjectWrapper

        ''' <summary>
        ''' Nothing for any other wrapped type, and the Appearance properties then throw, so a
        ''' velvatixSpreadSheetLayoutItem must be wrapped.
        ''' </summary>
        Protected ReadOnly Property LayoutItem As velvatixSpreadSheetLayoutItem
            Get
                Return TryCast(WrappedObject, velvatixSpreadSheetLayoutItem)
            End Get
        End Property
#Region "Appearance"
        ''' <summary>
        ''' Scrollbar and tab-selector visibility sit directly under Options, while the header flags
        ''' below sit under Options.View, so the setters reach different sub-objects.
        ''' </summary>
        <Category("3.Appearance"), Description("The VerticalScrollbar")>
        Public Property VerticalScrollbar() As SpreadsheetScrollbarVisibility
            Get
                Return LayoutItem.GetEditor.Options.VerticalScrollbar.Visibility
            End Get
            Set(value As SpreadsheetScrollbarVisibility)
                LayoutItem.GetEditor.Options.VerticalScrollbar.Visibility = Value
            End Set
        End Property
        <Category("3.Appearance"), Description("The HorizontalScrollbar")>
        Public Property HorizontalScrollbar() As SpreadsheetScrollbarVisibility
            Get
                Return LayoutItem.GetEditor.Options.HorizontalScrollbar.Visibility
            End Get
            Set(value As SpreadsheetScrollbarVisibility)
                LayoutItem.GetEditor.Options.HorizontalScrollbar.Visibility = Value
            End Set
        End Property
        <Category("3.Appearance"), Description("The TabSelectorStyle")>
        Public Property TabSelector() As SpreadsheetElementVisibility
            Get
                Return LayoutItem.GetEditor.Options.TabSelector.Visibility
            End Get
            Set(value As SpreadsheetElementVisibility)
                LayoutItem.GetEditor.Options.TabSelector.Visibility = Value
            End Set
        End Property

        ''' <summary>
        ''' A False value here hides the headers only in the hosted control's view; the workbook
        ''' data is not changed.
        ''' </summary>
        <Category("3.Appearance"), Description("The worksheet ShowColumnHeaders")>
        Public Property ShowColumnHeaders() As Boolean
            Get
                Return LayoutItem.GetEditor.Options.View.ShowColumnHeaders
            End Get
            Set(value As Boolean)
                LayoutItem.GetEditor.Options.View.ShowColumnHeaders = Value
            End Set
        End Property
        <Category("3.Appearance"), Description("The worksheet ShowRowHeaders")>
        Public Property ShowRowHeaders() As Boolean
            Get
                Return LayoutItem.GetEditor.Options.View.ShowRowHeaders
            End Get
            Set(value As Boolean)
                LayoutItem.GetEditor.Options.View.ShowRowHeaders = Value
            End Set
        End Property
        ''' <summary>
        ''' DefaultValue(0) lets the grid show other values as changed and offer Reset back to the
        ''' zero enum value.
        ''' </summary>
        <Category("4.Appearance Drawing"), Description("The Gadget border"), DefaultValue(0)>
        Public Property BorderStyle() As DevExpress.XtraEditors.Controls.BorderStyles
            Get
                Return LayoutItem.GetEditor.BorderStyle
            End Get
            Set(style As DevExpress.XtraEditors.Controls.BorderStyles)
                LayoutItem.GetEditor.BorderStyle = style
            End Set
        End Property

#End Region
        ''' <summary>
        ''' Exposes the control itself, so the grid can expand all of its properties under this
        ''' category. The prefix 9 sorts it after the other categories here.
        ''' </summary>
        <Category("9.Spread Sheet")>
        Public ReadOnly Property SpreadSheet As SpreadsheetControl
            Get
                ' This casts directly instead of using LayoutItem, so a wrapped object of another
                ' type gives Nothing instead of an exception.
                Dim item As velvatixSpreadSheetLayoutItem = TryCast(WrappedObject, velvatixSpreadSheetLayoutItem)
                If item IsNot Nothing Then
                    Return item.GetEditor()
                Else
                    Return Nothing
                End If
            End Get
        End Property

        Public Overrides Function Clone() As BasePropertyGridObjectWrapper
            ' Builds a new instance through the parameterless constructor; nothing from this
            ' wrapper is passed to it.
            Return New velvatixSpreadSheetLayoutItemProperties()
        End Function
    End Class
End Namespace
