' Exposes a grid gadget's settings in the DevExpress layout customization property grid by
' wrapping a GridGadgetLayoutItem. Each property resolves the wrapped item, gets its GridGadget
' through GetGadget, and then reads or writes one of three things: the gadget's backing fields,
' the live GridView1/GridControl1 options, or the layout item's own Template, DisplayRange and
' BorderStyle. String setters pass values through Nz, so a cleared value is stored as an empty
' string rather than Nothing. Category prefixes such as ".", "1." to "4." and "9." set the group
' order.
Imports System.ComponentModel
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.Utils
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraGrid.Views.Grid.Selection
Imports velvatix.BO.Gadget

Namespace Dashboard
Public Class GridGadgetLayoutItemProperties
    Inherits DevExpress.XtraLayout.BasePropertyGridObjectWrapper

    ''' <summary>
    ''' Typed view of the object the property grid is editing; it is Nothing if the wrapper holds
    ''' anything other than a GridGadgetLayoutItem.
    ''' </summary>
    Protected ReadOnly Property GadgetLayoutItem() As GridGadgetLayoutItem
        Get
            Return TryCast(Me.WrappedObject, GridGadgetLayoutItem)
        End Get
    End Property

	<CategoryAttribute("9.GridView View")>
	Public ReadOnly Property GridView() As GridView
        Get
            ' Hands out the live GridView, so the grid can edit its nested options directly.
            ' Changes take effect at once and are not copied into gadget fields.
            Return Me.GadgetLayoutItem.GetGadget().GridView1
        End Get
    End Property

    <Description("Gadget code is used to identify datasource. So another button gadget can explicitly point out which data is going to be processed. " & _
                "Ex. lanletec://Form?id=ABC&gadget=Grid1 -> send all data of gadget Grid1 to a new form ABC."), Category(".GadgetCode")>
    Public Property GadgetCode() As String
        Get
            Return GadgetLayoutItem.GetGadget()._gadgetCode
        End Get
        Set(value As String)
            ' Nz turns a cleared cell (Nothing) into an empty string, so later string comparisons
            ' on the code do not have to handle Nothing.
            GadgetLayoutItem.GetGadget()._gadgetCode = Helper.StrUtilities.Nz(value, String.Empty)
        End Set
    End Property

	<CategoryAttribute(".Title"), Description("The Gadget title")>
    Public Property Title() As String
        Get
            Return Me.GadgetLayoutItem.GetGadget()._title
        End Get
        Set(ByVal value As String)
            Me.GadgetLayoutItem.GetGadget()._title = Helper.StrUtilities.Nz(value, String.Empty)
        End Set
    End Property

    <Category("1.Template")>
    <TypeConverter(GetType(TemplateNameConverter))>
    <Description("The Gadget Template")>
    Public Property Template() As String
        Get
            ' Unlike the gadget fields, this value is stored on the layout item itself. The
            ' TypeConverter governs how the template name is presented and edited in the grid.
            Return Me.GadgetLayoutItem.Template
        End Get
        Set(ByVal value As String)
            Me.GadgetLayoutItem.Template = value
        End Set
    End Property

    <Category("2.Display Range"), Description("The Gadget Display range")>
    <TypeConverter(GetType(TemplateNameRangeConverter))>
    Public Property DisplayRange() As String
        Get
            Return Me.GadgetLayoutItem.DisplayRange
        End Get
        Set(ByVal value As String)
            ' Forwarded to the layout item, as Template is, and not to the gadget.
            Me.GadgetLayoutItem.DisplayRange = value
        End Set
    End Property

    <CategoryAttribute("2.Display Range"),
    Description("Editable columns: empty means grid is readonly. <all> means grid is editable. Otherwise the list of editable columns is declare here seperated with comma. Example AccntCode,Description")>
    Public Property EditableColumns As String
        Get
            Return GadgetLayoutItem.GetGadget()._editableColumns
        End Get
        Set(value As String)
            ' Clearing the cell stores an empty string, which the description above defines as a
            ' read-only grid.
            GadgetLayoutItem.GetGadget()._editableColumns = Helper.StrUtilities.Nz(value, String.Empty)
        End Set
    End Property

    <Category("3.Appearance"), Description("The Gadget border"), DefaultValue(BorderStyles.NoBorder)>
    Public Property BorderStyle() As BorderStyles
        Get
            Return Me.GadgetLayoutItem.BorderStyle
        End Get
        Set(ByVal value As BorderStyles)
            ' Applies to the layout item's border, not to the GridView's own border.
            Me.GadgetLayoutItem.BorderStyle = value
        End Set
    End Property

	<CategoryAttribute("3.Appearance"), Description("The Gadget ShowFindPanel")>
    Public Property ShowFindPanel() As Boolean
        Get
            ' Reports the current state of the live view, not a stored setting, so it reflects the
            ' panel as the user left it.
            Return CType(Me.GadgetLayoutItem.GetGadget().GridView1, GridView).IsFindPanelVisible
        End Get
        Set(ByVal value As Boolean)
            Dim ggv = CType(Me.GadgetLayoutItem.GetGadget().GridView1, GridView)
            ' Leaves the view alone when the requested state already matches, so re-assigning the
            ' same value does not toggle the panel.
            If ggv.IsFindPanelVisible = value Then Return

            If value Then
                ggv.ShowFindPanel()
                ggv.ShowFindPanel()
            Else
                ggv.HideFindPanel()
            End If
        End Set
    End Property

	<CategoryAttribute("3.Appearance"), Description("The Gadget ShowNavigator")>
    Public Property ShowNavigator() As Boolean
        Get
            Return Me.GadgetLayoutItem.GetGadget().GridControl1.UseEmbeddedNavigator
        End Get
        Set(ByVal value As Boolean)
            ' Skips the assignment when the navigator is already in the requested state.
            If Me.GadgetLayoutItem.GetGadget().GridControl1.UseEmbeddedNavigator = value Then Return
            Me.GadgetLayoutItem.GetGadget().GridControl1.UseEmbeddedNavigator = value
        End Set
    End Property

    <CategoryAttribute("3.Appearance"), Description("The Gadget ShowSelector")>
    Public Property ShowSelector() As Boolean
        Get
            Dim vw = Me.GadgetLayoutItem.GetGadget().GridView1
            ' Only the header checkbox option is checked. The other selector options set below are
            ' assumed to follow it.
            Return vw.OptionsSelection.ShowCheckBoxSelectorInColumnHeader = DefaultBoolean.True
        End Get
        Set(ByVal value As Boolean)
            Dim vw = Me.GadgetLayoutItem.GetGadget().GridView1
            ' Enabling turns on checkbox-based multi-row selection: checkboxes in the header and
            ' in group rows, clicking a checkbox does not move focus, and the selector column is
            ' 40 pixels wide.
            If value Then
                vw.OptionsSelection.ShowCheckBoxSelectorInColumnHeader = DevExpress.Utils.DefaultBoolean.True
                vw.OptionsSelection.ShowCheckBoxSelectorInGroupRow = DevExpress.Utils.DefaultBoolean.True
                vw.OptionsSelection.ShowCheckBoxSelectorChangesSelectionNavigation = DevExpress.Utils.DefaultBoolean.False
                vw.OptionsSelection.MultiSelectMode = GridMultiSelectMode.CheckBoxRowSelect
                vw.OptionsSelection.MultiSelect = True
                vw.OptionsSelection.CheckBoxSelectorColumnWidth = 40
            Else
                vw.OptionsSelection.ShowCheckBoxSelectorInColumnHeader = DevExpress.Utils.DefaultBoolean.False
                vw.OptionsSelection.ShowCheckBoxSelectorInGroupRow = DefaultBoolean.False
                vw.OptionsSelection.ShowCheckBoxSelectorChangesSelectionNavigation = DefaultBoolean.False
                vw.OptionsSelection.MultiSelectMode = GridMultiSelectMode.RowSelect
            End If
        End Set
    End Property

    <CategoryAttribute("3.Appearance"), Description("Show row indicator")>
    Public Property ShowIndicator() As Boolean
        Get
            Dim vw = Me.GadgetLayoutItem.GetGadget().GridView1
            Return vw.OptionsView.ShowIndicator
        End Get
        Set(ByVal value As Boolean)
            Dim vw = Me.GadgetLayoutItem.GetGadget().GridView1
            ' Toggles the row indicator column directly on the live view.
            vw.OptionsView.ShowIndicator = value
        End Set
    End Property

    Public Overrides Function Clone() As DevExpress.XtraLayout.BasePropertyGridObjectWrapper
        ' Returns a new wrapper of the same type with no state carried over. The properties read
        ' through WrappedObject, so they only work once an item is wrapped.
        Return New GridGadgetLayoutItemProperties()
    End Function

	<CategoryAttribute("3.Appearance"), Description("The Split Container - Vertical")>
    Public Property SplitVertical As Boolean
        Get
            Return GadgetLayoutItem.GetGadget()._splitVertical
        End Get
        Set(value As Boolean)
            ' Only the gadget field is updated here. The split layout itself is not rearranged by
            ' this setter.
            GadgetLayoutItem.GetGadget()._splitVertical = value
        End Set
    End Property

	<CategoryAttribute("3.Appearance"), Description("The Split Container - Horizontal")>
    Public Property SplitHorizontal As Boolean
        Get
            Return GadgetLayoutItem.GetGadget()._splitHorizontal
        End Get
        Set(value As Boolean)
            GadgetLayoutItem.GetGadget()._splitHorizontal = value
        End Set
    End Property

	<CategoryAttribute("4. Commands"), Description("Lanletec command, run when user select a record")>
    Public Property SelectCommand As String
        Get
            Return GadgetLayoutItem.GetGadget()._selectCommand
        End Get
        Set(value As String)
            ' An empty string is stored when the cell is cleared, so the command field never holds
            ' Nothing after an edit here.
            GadgetLayoutItem.GetGadget()._selectCommand = Helper.StrUtilities.Nz(value, String.Empty)
        End Set
    End Property

	<CategoryAttribute("4. Commands"), Description("Lanletec command, run when user check a record")>
    Public Property SelectionChangedCommand As String
        Get
            Return GadgetLayoutItem.GetGadget()._selectionChangedCommand
        End Get
        Set(value As String)
            GadgetLayoutItem.GetGadget()._selectionChangedCommand = Helper.StrUtilities.Nz(value, String.Empty)
        End Set
    End Property

	<CategoryAttribute("4. Commands"), Description("Lanletec command, run when user double click a record")>
    Public Property DoubleClickCommand As String
        Get
            Return GadgetLayoutItem.GetGadget()._doubleClickCommand
        End Get
        Set(value As String)
            GadgetLayoutItem.GetGadget()._doubleClickCommand = Helper.StrUtilities.Nz(value, String.Empty)
        End Set
    End Property

    <CategoryAttribute("4. Commands"), Description("Lanletec command, run when user right click")> _
    Public ReadOnly Property DrillDownCommands As List(Of ContextMenuURLCommand)
        Get
            ' Has no setter, so the grid cannot assign a new list. Any drill-down entries are
            ' edited through the list this property returns.
            Return Me.GadgetLayoutItem.GetGadget().DrillDownCommands
        End Get
    End Property

End Class
End Namespace
