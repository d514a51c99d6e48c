' Property-grid wrapper for a banded grid layout item. Each property reaches through the wrapped
' item to its BandGridGadget and reads or writes either the gadget's own fields or its
' BandedGridView1 options, so edits act on the live control. Text settings are normalized from
' null to empty before they are stored. HeaderRange rebuilds the band headers when it changes, and
' MultiSelect also adjusts related grid options. The find-panel and navigator flags go through the
' layout item's own properties, while the rest call GetGadget directly.
Imports System.ComponentModel
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.BandedGrid
Imports System.Drawing.Design
Imports System.Drawing
Imports velvatix.BO
Imports velvatix.BO.Gadget

Namespace Dashboard
Public Class BandGridGadgetLayoutItemProperties
    Inherits DevExpress.XtraLayout.BasePropertyGridObjectWrapper

    ''' <summary>
    ''' Returns Nothing when the wrapped object is not a BandGridGadgetLayoutItem; the properties
    ''' below then dereference it without a check.
    ''' </summary>
    Protected ReadOnly Property GadgetLayoutItem() As BandGridGadgetLayoutItem
        Get
            Return TryCast(WrappedObject, BandGridGadgetLayoutItem)
        End Get
    End Property

    ''' <summary>
    ''' Exposes the gadget's live BandedGridView, so the grid can edit its nested options in place.
    ''' </summary>
    <Category("9.Band Grid View")> _
    Public ReadOnly Property BandedView() As BandedGridView
        Get
            Return GadgetLayoutItem.GetGadget().BandedGridView1
        End Get
    End Property
    ''' <summary>
    ''' Returns the view's live column collection, not a copy, so column edits made in the grid
    ''' apply straight to the view.
    ''' </summary>
    <Category("9.Band Grid View")> _
    Public ReadOnly Property Columns() As BandedGridColumnCollection
        Get
            Return GadgetLayoutItem.GetGadget().BandedGridView1.Columns
        End Get
    End Property

    ''' <summary>
    ''' Returns the view's live band collection; HeaderRange can rebuild these bands through
    ''' AddBandedHeaders.
    ''' </summary>
    <Category("9.Band Grid View")> _
    Public ReadOnly Property Bands() As GridBandCollection
        Get
            Return GadgetLayoutItem.GetGadget().BandedGridView1.Bands
        End Get
    End Property


    <Description("Gadget code is used to identify datasource. So another button gadget can explicitly point out which data is going to be processed. Ex. phoebus://Form?id=ABC&gadget=Grid1 -> send all data of gadget Grid1 to a new form ABC.")> _
    <Category(".GadgetCode")> _
    Public Property GadgetCode() As String
        Get
            Return Me.GadgetLayoutItem.GetGadget()._gadgetCode
        End Get
        Set(ByVal value As String)
            ' A null from the grid is stored as an empty string, so the getter never hands back
            ' null after an edit.
            Me.GadgetLayoutItem.GetGadget()._gadgetCode = Helper.Nz(value, String.Empty)
        End Set
    End Property
    <Description("The Gadget title")> _
    <Category(".Title")> _
    Public Property Title() As String
        Get
            Return GadgetLayoutItem.GetGadget()._title
        End Get
        Set(ByVal value As String)
            GadgetLayoutItem.GetGadget()._title = Helper.Nz(value, String.Empty)
        End Set
    End Property

    <Description("The Gadget Template")> _
    <Category("1.Template")> _
    <TypeConverter(GetType(TemplateNameConverter))> _
    Public Property Template() As String
        Get
            ' Template and DisplayRange are held on the layout item, not on the gadget, and
            ' TemplateNameConverter supplies the choices shown in the grid.
            Return GadgetLayoutItem.Template
        End Get
        Set(ByVal value As String)
            GadgetLayoutItem.Template = value
        End Set
    End Property
    <Description("The Gadget Display range")> _
    <Category("2.Display Range")> _
    <TypeConverter(GetType(TemplateNameRangeConverter))> _
    Public Property DisplayRange() As String
        Get
            Return GadgetLayoutItem.DisplayRange
        End Get
        Set(ByVal value As String)
            GadgetLayoutItem.DisplayRange = value
        End Set
    End Property
    <Description("The Gadget Display range")> _
    <Category("2.Display Range")> _
    <TypeConverter(GetType(TemplateNameRangeConverter))> _
    Public Property HeaderRange() As String
        Get
            Return GadgetLayoutItem.GetGadget()._headerRange
        End Get
        Set(ByVal value As String)
            ' Null is turned into empty before the comparison, so clearing an already-empty range
            ' counts as no change.
            value = Helper.Nz(value, String.Empty)
            ' Skips the rebuild when the value is unchanged; setting the same range twice calls
            ' AddBandedHeaders only once.
            If (value.Equals(GadgetLayoutItem.GetGadget()._headerRange)) Then Return
            GadgetLayoutItem.GetGadget()._headerRange = value
            ' Stores the new range before rebuilding the headers, so AddBandedHeaders can read the
            ' updated _headerRange field.
            GadgetLayoutItem.GetGadget().AddBandedHeaders()
        End Set
    End Property

    <Description("Editable columns: empty means grid is readonly. <all> means grid is editable. Otherwise the list of editable columns is declare here seperated with comma. Example AccntCode,Description")> _
     <Category("2.Display Range")> _
    Public Property EditableColumns() As String
        Get
            Return GadgetLayoutItem.GetGadget()._editableColumns
        End Get
        Set(ByVal value As String)
            ' Going by the description, an empty string here keeps the grid read-only, so a null
            ' from the grid ends up read-only as well.
            GadgetLayoutItem.GetGadget()._editableColumns = Helper.Nz(value, String.Empty)
        End Set
    End Property
    <Description("The Gadget border")> _
    <DefaultValue(0)> _
    <Category("3.Appearance")> _
    Public Property BorderStyle() As DevExpress.XtraEditors.Controls.BorderStyles
        Get
            ' BorderStyle is held on the layout item; BrowserGadget applies its stored
            ' _borderStyle to GadgetRootPanel when it loads.
            Return GadgetLayoutItem.BorderStyle
        End Get
        Set(ByVal value As DevExpress.XtraEditors.Controls.BorderStyles)
            GadgetLayoutItem.BorderStyle = value
        End Set
    End Property
   
    <Category("3.Appearance")> _
        <Description("The Gadget ShowFindPanel")> _
    Public Property ShowFindPanel() As Boolean
        Get
            ' Goes through the layout item's property, which returns False instead of failing when
            ' the hosted control is not a BandGridGadget.
            Return GadgetLayoutItem.ShowFindPanel
        End Get
        Set(ByVal value As Boolean)
            GadgetLayoutItem.ShowFindPanel = value
        End Set
    End Property

    <Category("3.Appearance")> _
    <Description("The Gadget Column Headers")> _
    Public Property ShowColumnHeader() As Boolean
        Get
            ' Acts directly on the view's OptionsView and keeps no copy of its own, so the grid
            ' always shows the view's current state.
            Return GadgetLayoutItem.GetGadget().BandedGridView1.OptionsView.ShowColumnHeaders
        End Get
        Set(ByVal value As Boolean)
            GadgetLayoutItem.GetGadget().BandedGridView1.OptionsView.ShowColumnHeaders = value
        End Set
    End Property
    <Description("The Gadget ShowNavigator")> _
       <Category("3.Appearance")> _
    Public Property ShowNavigator() As Boolean
        Get
            Return GadgetLayoutItem.ShowNavigator
        End Get
        Set(ByVal value As Boolean)
            GadgetLayoutItem.ShowNavigator = value
        End Set
    End Property

    Public Overrides Function Clone() As DevExpress.XtraLayout.BasePropertyGridObjectWrapper
        ' Returns a fresh wrapper with no wrapped object; its properties only work once the layout
        ' framework assigns WrappedObject.
        Return New BandGridGadgetLayoutItemProperties
    End Function
    <Description("The Split Container - Vertical")> _
      <Category("3.Appearance")> _
    Public Property SplitVertical() As Boolean
        Get
            Return GadgetLayoutItem.GetGadget()._splitVertical
        End Get
        Set(ByVal value As Boolean)
            ' Only stores the flag on the gadget; this setter changes no layout itself.
            GadgetLayoutItem.GetGadget()._splitVertical = value
        End Set
    End Property

    <Description("The Split Container - Horizontal")> _
          <Category("3.Appearance")> _
    Public Property SplitHorizontal() As Boolean
        Get
            Return GadgetLayoutItem.GetGadget()._splitHorizontal
        End Get
        Set(ByVal value As Boolean)
            GadgetLayoutItem.GetGadget()._splitHorizontal = value
        End Set
    End Property

    <Category("4. Selection")> _
      <Description("Selection record behaviours")> _
    Public Property MultiSelect() As Boolean
        Get
            Return GadgetLayoutItem.GetGadget().BandedGridView1.OptionsSelection.MultiSelect
        End Get
        Set(ByVal value As Boolean)
            ' Enabling multi-select also changes two other view options; disabling it changes only
            ' MultiSelect and leaves the mode and cell merging as they were.
            GadgetLayoutItem.GetGadget().BandedGridView1.OptionsSelection.MultiSelect = value
            If (value) Then
                ' Checkbox row selection is forced so that every row can be checked, and cell
                ' merging is switched off next to it.
                GadgetLayoutItem.GetGadget().BandedGridView1.OptionsSelection.MultiSelectMode = DevExpress.XtraGrid.Views.Grid.GridMultiSelectMode.CheckBoxRowSelect
                GadgetLayoutItem.GetGadget().BandedGridView1.OptionsView.AllowCellMerge = False
            End If
        End Set
    End Property
    <Category("4. Selection")> _
      <Description("Show row indicator")> _
    Public Property ShowIndicator() As Boolean
        Get
            Return GadgetLayoutItem.GetGadget().BandedGridView1.OptionsView.ShowIndicator
        End Get
        Set(ByVal value As Boolean)
            GadgetLayoutItem.GetGadget().BandedGridView1.OptionsView.ShowIndicator = value
        End Set
    End Property

    <Category("5. Commands")> _
      <Description("Phoebus command, run when user select a record")> _
    Public Property SelectCommand() As String
        Get
            Return GadgetLayoutItem.GetGadget()._selectCommand
        End Get
        Set(ByVal value As String)
            ' Command strings are stored as entered; a null becomes empty, which leaves no command
            ' set.
            GadgetLayoutItem.GetGadget()._selectCommand = Helper.Nz(value, String.Empty)
        End Set
    End Property

    <Description("Phoebus command, run when user check a record")> _
           <Category("5. Commands")> _
    Public Property SelectionChangedCommand() As String
        Get
            Return GadgetLayoutItem.GetGadget()._selectionChangedCommand
        End Get
        Set(ByVal value As String)
            GadgetLayoutItem.GetGadget()._selectionChangedCommand = Helper.Nz(value, String.Empty)
        End Set
    End Property

    <Description("Phoebus command, run when user double click a record")> _
           <Category("5. Commands")> _
    Public Property DoubleClickCommand() As String
        Get
            Return GadgetLayoutItem.GetGadget()._doubleClickCommand
        End Get
        Set(ByVal value As String)
            GadgetLayoutItem.GetGadget()._doubleClickCommand = Helper.Nz(value, String.Empty)
        End Set
    End Property
    <Description("Phoebus command, run when user right click")> _
           <Category("5. Commands")> _
    Public ReadOnly Property DrillDownCommands() As Collections.Generic.List(Of ContextMenuURLCommand)
        Get
            ' Read-only, but it returns the gadget's own list, so the grid's collection editor
            ' adds and removes commands on the gadget itself.
            Return GadgetLayoutItem.GetGadget().DrillDownCommands
        End Get
    End Property
   
End Class
End Namespace
