' Lets a dashboard layout host a tree-list gadget and exposes its design-time settings to a
' property grid. TreeGadgetLayoutItem supplies the gadget's icon and display name and unwraps its
' hosted control as a TreeGadget. TreeGadgetLayoutItemProperties wraps such an item and forwards
' each grid property either to the layout item itself (template, display range, border) or to the
' gadget's fields and its TreeList1 control. The wrapper caches nothing: every getter and setter
' resolves WrappedObject again, so grid edits land on the live gadget at once. String setters turn
' Nothing into an empty string before storing it.
Imports DevExpress.XtraTreeList.Columns
Imports velvatix.BO.Gadget
Imports velvatix.BO.Forms
Imports velvatix.Helper
Imports DevExpress.XtraLayout.Customization
Imports DevExpress.XtraEditors.Controls
Imports System.ComponentModel

Namespace Dashboard
Public Class TreeGadgetLayoutItem
    Inherits GadgetLayoutItem

    Public Function GetGadget() As TreeGadget
        ' Returns Nothing when the hosted control is not a TreeGadget. Most wrapper properties
        ' below dereference the result directly, so they assume the item always hosts one.
        Return TryCast(MyBase.controlCore, TreeGadget)
    End Function

    Protected Overrides Function GetGadgetIcon() As System.Drawing.Image
        ' Looks up the shared "miniTree" image through the resource proxy and passes Nothing as
        ' its second argument.
        Return velvatix.BO.ResourceProxy.GetImg("miniTree", Nothing)
    End Function

    Protected Overrides Function GetGadgetName() As String
        ' The name goes through the localisation proxy, so the text shown depends on the current
        ' resources.
        Return SatResourceProxy.ResStr("Tree Gadget")
    End Function

End Class

''' <summary>
''' Property-grid wrapper for one TreeGadgetLayoutItem. The numeric and dot prefixes in the category
''' names order the groups in the grid, because category names sort alphabetically; ".GadgetCode"
''' sorts first and "9.Tree View" sorts last.
''' </summary>
Public Class TreeGadgetLayoutItemProperties
    Inherits DevExpress.XtraLayout.BasePropertyGridObjectWrapper

    Public Sub New()

    End Sub

    <ComponentModel.Browsable(False)> _
    Public ReadOnly Property GadgetLayoutItem() As TreeGadgetLayoutItem
        Get
            ' Yields Nothing if the grid has wrapped some other kind of object. Properties that go
            ' through this without checking then fail on Nothing.
            Return TryCast(WrappedObject, TreeGadgetLayoutItem)
        End Get
    End Property

    <ComponentModel.Category("9.Tree View")> _
    Public ReadOnly Property TreeList() As DevExpress.XtraTreeList.TreeList
        Get
            Dim oc As TreeGadgetLayoutItem = (TryCast(WrappedObject, TreeGadgetLayoutItem))
            ' Only TreeList and Columns guard against a wrapped object of the wrong type; they
            ' return Nothing instead of throwing.
            If oc IsNot Nothing Then
                Return oc.GetGadget().TreeList1
            End If

            Return Nothing
        End Get
    End Property

    <ComponentModel.Category("9.Tree View")> _
    Public ReadOnly Property Columns() As TreeListColumnCollection
        Get
            Dim oc As TreeGadgetLayoutItem = (TryCast(WrappedObject, TreeGadgetLayoutItem))
            If oc IsNot Nothing Then
                Return oc.GetGadget().TreeList1.Columns
            End If

            Return Nothing
        End Get
    End Property


    <ComponentModel.Description("Gadget code is used to identify datasource. So another button gadget can explicitly point out which data is going to be processed. Ex. phoebus://Form?id=ABC&gadget=Grid1 -> send all data of gadget Grid1 to a new form ABC."), _
     ComponentModel.Category(".GadgetCode")> _
    Public Property GadgetCode() As String
        Get
            Return GadgetLayoutItem.GetGadget()._gadgetCode
        End Get
        Set(ByVal value As String)
            ' Nz maps a cleared grid cell (Nothing) to "", so the gadget field is never set to
            ' Nothing through this setter.
            GadgetLayoutItem.GetGadget()._gadgetCode = Nz(value, String.Empty)
        End Set
    End Property

    <ComponentModel.Category(".Title"), _
     ComponentModel.Description("The Gadget title")> _
    Public Property Title() As String
        Get
            Return GadgetLayoutItem.GetGadget()._title
        End Get
        Set(ByVal value As String)
            GadgetLayoutItem.GetGadget()._title = Nz(value, String.Empty)
        End Set
    End Property

    <ComponentModel.Description("The Gadget Template"), _
       ComponentModel.Category("1.Template"), _
       ComponentModel.TypeConverter(GetType(TemplateNameConverter))> _
    Public Property Template() As String
        Get
            ' Template and DisplayRange are held on the layout item, not on the gadget, and the
            ' value is passed through unchanged without Nz.
            Return GadgetLayoutItem.Template
        End Get
        Set(ByVal value As String)
            GadgetLayoutItem.Template = value
        End Set
    End Property

    <ComponentModel.Category("2.Display Range"), _
 ComponentModel.Description("The Gadget Display range"), _
 ComponentModel.TypeConverter(GetType(TemplateNameRangeConverter))> _
    Public Property DisplayRange() As String
        Get
            Return GadgetLayoutItem.DisplayRange
        End Get
        Set(ByVal value As String)
            GadgetLayoutItem.DisplayRange = value
        End Set
    End Property

    <ComponentModel.Description("Editable columns: empty means grid is readonly. <all> means grid is editable. Otherwise the list of editable columns is declare here seperated with comma. Example AccntCode,Description"), _
  ComponentModel.Category("2.Display Range")> _
    Public Property EditableColumns() As String
        Get
            ' The value is free text. The description says "" means read-only, "<all>" means every
            ' column is editable, and otherwise it is a comma list such as
            ' "AccntCode,Description". Nothing here parses it.
            Return GadgetLayoutItem.GetGadget()._editableColumns
        End Get
        Set(ByVal value As String)
            GadgetLayoutItem.GetGadget()._editableColumns = Nz(value, String.Empty)
        End Set
    End Property

    <Category("4. Selection"), _
     Description("Selection check box")> _
    Public Property ShowCheckBox() As Boolean
        Get
            Return Me.GadgetLayoutItem.GetGadget().TreeList1.OptionsView.ShowCheckBoxes
        End Get
        Set(ByVal val As Boolean)
            Me.GadgetLayoutItem.GetGadget().TreeList1.OptionsView.ShowCheckBoxes = val
        End Set
    End Property

    <ComponentModel.Description("The Gadget border"), _
  ComponentModel.Category("3.Appearance"), _
 ComponentModel.DefaultValue(BorderStyles.NoBorder)> _
    Public Property BorderStyle() As BorderStyles
        Get
            Return GadgetLayoutItem.BorderStyle
        End Get
        Set(ByVal value As BorderStyles)
            GadgetLayoutItem.BorderStyle = value
        End Set
    End Property
    <ComponentModel.Category("3.Appearance"), _
 ComponentModel.TypeConverter(GetType(ColumnNameNameConverter_ForTreeGadget)), _
 ComponentModel.Description("The Description")> _
    Public Property KeyFieldName() As String
        Get
            Return Me.GadgetLayoutItem.GetGadget().TreeList1.KeyFieldName
        End Get
        Set(ByVal value As String)
            value = StrUtilities.Nz(value, String.Empty)
            ' The value is already Nz-normalised, so Equals compares against "" rather than
            ' Nothing. The tree list is assigned only when the name actually changes, and setting
            ' the same name again does nothing.
            If Not Me.GadgetLayoutItem.GetGadget().TreeList1.KeyFieldName.Equals(value) Then
                Me.GadgetLayoutItem.GetGadget().TreeList1.KeyFieldName = value
            End If
        End Set
    End Property

    <ComponentModel.TypeConverter(GetType(ColumnNameNameConverter_ForTreeGadget)), _
  ComponentModel.Description("The Description"), _
  ComponentModel.Category("3.Appearance")> _
    Public Property ParentFieldName() As String
        Get
            Return Me.GadgetLayoutItem.GetGadget().TreeList1.ParentFieldName
        End Get
        Set(ByVal value As String)
            value = StrUtilities.Nz(value, String.Empty)

            ' Same change-only assignment as KeyFieldName. Together, the key and parent field
            ' names decide how flat rows nest into the tree.
            If Not Me.GadgetLayoutItem.GetGadget().TreeList1.ParentFieldName.Equals(value) Then
                Me.GadgetLayoutItem.GetGadget().TreeList1.ParentFieldName = value
            End If
        End Set
    End Property


    <Category("3.Appearance"), _
        Description("Show find panel")> _
    Public Property ShowFindPanel() As Boolean
        Get
            Return Me.GadgetLayoutItem.GetGadget().TreeList1.OptionsFind.AlwaysVisible
        End Get
        Set(ByVal val As Boolean)
            ' The getter reads only AlwaysVisible, but the setter changes AlwaysVisible and
            ' AllowFindPanel together. AllowFindPanel is touched only when AlwaysVisible differs
            ' from the new value.
            If Not Me.GadgetLayoutItem.GetGadget().TreeList1.OptionsFind.AlwaysVisible.Equals(val) Then
                Me.GadgetLayoutItem.GetGadget().TreeList1.OptionsFind.AlwaysVisible = val
                Me.GadgetLayoutItem.GetGadget().TreeList1.OptionsFind.AllowFindPanel = val
            End If
        End Set
    End Property

    <Category("3.Appearance"), _
    Description("Level Appearance")> _
Public ReadOnly Property LevelAppearance() As List(Of DevExpress.Utils.AppearanceObject)
        Get
            ' Read-only, so the grid can edit the items of the gadget's list but cannot replace
            ' the list itself.
            Return Me.GadgetLayoutItem.GetGadget().LevelAppearances
        End Get
    End Property

    <Category("4. Selection"), _
        Description("The show the row header, which indicate the selected record")> _
    Public Property ShowRowIndicator() As Boolean
        Get
            Return Me.GadgetLayoutItem.GetGadget().TreeList1.OptionsView.ShowIndicator
        End Get
        Set(ByVal val As Boolean)
            ' Assigns only when the value changes, which avoids a redundant write to the tree
            ' list's view options.
            If Not Me.GadgetLayoutItem.GetGadget().TreeList1.OptionsView.ShowIndicator.Equals(val) Then
                Me.GadgetLayoutItem.GetGadget().TreeList1.OptionsView.ShowIndicator = val
            End If

        End Set
    End Property
''' <summary>
''' Command that will be run when current selected record is changed
''' </summary>
    <ComponentModel.Description("Phoebus command, run when user select a record"), _
    ComponentModel.Category("5. Commands")> _
    Public Property SelectCommand() As String
        Get
            ' SelectCommand is stored in the gadget's _selectionChangedCommand field, not in
            ' _selectCommand.
            Return GadgetLayoutItem.GetGadget()._selectionChangedCommand
        End Get
        Set(ByVal value As String)
            GadgetLayoutItem.GetGadget()._selectionChangedCommand = Nz(value, String.Empty)
        End Set
    End Property

    <ComponentModel.Category("5. Commands"), _
   ComponentModel.Description("Phoebus command, run when user select a record")> _
    Public Property CheckedCommand() As String
        Get
            ' CheckedCommand is stored in _selectCommand. Keep this mapping in step with
            ' SelectCommand when renaming either field.
            Return GadgetLayoutItem.GetGadget()._selectCommand
        End Get
        Set(ByVal value As String)
            GadgetLayoutItem.GetGadget()._selectCommand = Nz(value, String.Empty)
        End Set
    End Property
    ''' <summary>
    ''' Command that will run when user double click to current row
    ''' </summary>
    <ComponentModel.Description("Phoebus command, run when user double click a record"), _
     ComponentModel.Category("5. Commands")> _
    Public Property DoubleClickCommand() As String
        Get
            Return GadgetLayoutItem.GetGadget()._doubleClickCommand
        End Get
        Set(ByVal value As String)
            GadgetLayoutItem.GetGadget()._doubleClickCommand = Nz(value, String.Empty)
        End Set
    End Property


    <ComponentModel.Category("5. Commands"), _
   ComponentModel.Description("Phoebus command, run when user right click")> _
    Public ReadOnly Property DrillDownCommands() As List(Of BO.Gadget.ContextMenuURLCommand)
        Get
            ' Like LevelAppearance, this exposes the gadget's list without a setter, so
            ' right-click commands can be added or removed but the list cannot be replaced.
            Return GadgetLayoutItem.GetGadget().DrillDownCommands
        End Get
    End Property


    <ComponentModel.Description("Action column, executed when user click to this column"), _
    ComponentModel.Category("5. Commands")> _
   Public ReadOnly Property ActionColumns() As List(Of ColumnURLCommand)
        Get
            ' Action column definitions are edited in place through whatever list the gadget
            ' exposes.
            Return GadgetLayoutItem.GetGadget().ActionColumns
        End Get
    End Property

    Public Overrides Function Clone() As DevExpress.XtraLayout.BasePropertyGridObjectWrapper
        ' Returns a fresh wrapper. No wrapped object or other state is copied into it.
        Return New TreeGadgetLayoutItemProperties
    End Function


End Class
End Namespace
