' Exposes a tree list layout item to a property grid. The wrapper keeps no state of its own: every
' setting is read and written straight through to the velvatixTreeList that the item hosts. It
' reaches that tree list each time via LayoutItem.GetEditor.TreeList1. velvatixTreeListLayoutItem
' supplies the editor by casting its control. The numbered category names order the grid's groups,
' since categories sort by name.
Imports DevExpress.XtraLayout
Imports velvatix.Helper
Imports System.ComponentModel
Imports velvatix.BO.Forms
Imports DevExpress.XtraEditors.Controls

Namespace Forms
''' <summary>
''' Property grid wrapper for a tree list layout item. Every property except TreeList reads through
''' LayoutItem.GetEditor with no null check, so the wrapped object must be a
''' velvatixTreeListLayoutItem whose control is a velvatixTreeList.
''' </summary>
Public Class velvatixTreeListLayoutItemProperties
    Inherits BasePropertyGridObjectWrapper

    Public ReadOnly Property LayoutItem() As velvatixTreeListLayoutItem
        Get
            ' Nothing when the wrapped object is another kind of item.
            Return TryCast(WrappedObject, velvatixTreeListLayoutItem)
        End Get
    End Property

    Public ReadOnly Property TreeList() As DevExpress.XtraTreeList.TreeList
        Get
            ' Unlike the other properties, this one returns Nothing when the wrapped object is of
            ' another type.
            Dim li = TryCast(WrappedObject, velvatixTreeListLayoutItem)
            If (li IsNot Nothing) Then Return li.GetEditor.TreeList1
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' DefaultValue lets the grid tell a changed border from the default one.
    ''' </summary>
    <Category("2.Appearance")> _
    <DefaultValue(0)> _
    <Description("The TreeList border")> _
    Public Property BorderStyle() As BorderStyles
        Get
            Return Me.LayoutItem.GetEditor.TreeList1.BorderStyle
        End Get
        Set(ByVal value As BorderStyles)
            Me.LayoutItem.GetEditor.TreeList1.BorderStyle = value
        End Set
    End Property

    <Category("2.Appearance")> _
    <Description("The Description")> _
    <TypeConverter(GetType(ColumnNameNameConverter_For_velvatixTreeList))> _
    Public Property KeyFieldName() As String
        Get
            Return LayoutItem.GetEditor.TreeList1.KeyFieldName
        End Get
        Set(ByVal value As String)
            ' The value is normalised with Nz, and the tree list is written only when it differs
            ' from the current key field name.
            value = StrUtilities.Nz(value, String.Empty)
            If (Not Me.LayoutItem.GetEditor.TreeList1.KeyFieldName.Equals(value)) Then _
                Me.LayoutItem.GetEditor.TreeList1.KeyFieldName = value
        End Set
    End Property
    <Category("2.Appearance")> _
    <Description("The Description")> _
    <TypeConverter(GetType(ColumnNameNameConverter_For_velvatixTreeList))> _
    Public Property ParentFieldName() As String
        Get
            Return LayoutItem.GetEditor.TreeList1.ParentFieldName
        End Get
        Set(ByVal value As String)
            ' Same rule as KeyFieldName: normalised with Nz and written only on change.
            value = StrUtilities.Nz(value, String.Empty)
            If (Not Me.LayoutItem.GetEditor.TreeList1.ParentFieldName.Equals(value)) Then _
                Me.LayoutItem.GetEditor.TreeList1.ParentFieldName = value
        End Set
    End Property


    <Category("2.Appearance")> _
    <Description("Show find panel")> _
    Public Property ShowFindPanel() As Boolean
        Get
            Return Me.LayoutItem.GetEditor.TreeList1.OptionsFind.AlwaysVisible
        End Get
        Set(ByVal value As Boolean)
            ' Both find-panel options follow one value, so turning it off also disallows the
            ' panel; the getter reads only AlwaysVisible.
            If (Not Me.LayoutItem.GetEditor.TreeList1.OptionsFind.AlwaysVisible.Equals(value)) Then
                Me.LayoutItem.GetEditor.TreeList1.OptionsFind.AlwaysVisible = value
                Me.LayoutItem.GetEditor.TreeList1.OptionsFind.AllowFindPanel = value
            End If
        End Set
    End Property



    <Category("2.Appearance")> _
    <Description("Each level can have a difference appearance now. ")> _
    Public ReadOnly Property LevelAppearance() As List(Of DevExpress.Utils.AppearanceObject)
        Get
            ' No setter: the grid can only edit the entries of the list the editor returns.
            Return LayoutItem.GetEditor.LevelAppearances
        End Get
    End Property

    <Category("3. Selection")> _
    <Description("Selection check box")> _
    Public Property ShowCheckBox() As Boolean
        Get
            Return Me.LayoutItem.GetEditor.TreeList1.OptionsView.ShowCheckBoxes
        End Get
        Set(ByVal value As Boolean)
            ' Written unconditionally, unlike the neighbouring setters that compare first.
            Me.LayoutItem.GetEditor.TreeList1.OptionsView.ShowCheckBoxes = value
        End Set
    End Property

    <Category("3. Selection")> _
    <Description("The show the row header, which indicate the selected record")> _
    Public Property ShowRowIndicator() As Boolean
        Get
            Return Me.LayoutItem.GetEditor.TreeList1.OptionsView.ShowIndicator
        End Get
        Set(ByVal value As Boolean)
            If (Not Me.LayoutItem.GetEditor.TreeList1.OptionsView.ShowIndicator.Equals(value)) Then
                Me.LayoutItem.GetEditor.TreeList1.OptionsView.ShowIndicator = value
            End If
        End Set
    End Property


    <Category("4. Commands")> _
    <Description("Action column, executed when user click to this column")> _
    Public ReadOnly Property ActionColumns() As List(Of ColumnURLCommand)
        Get
            ' No setter; the grid edits the editor's action columns through the returned list.
            Return Me.LayoutItem.GetEditor.ActionColumns
        End Get
    End Property

    <Category("4. Commands")> _
    <Description("Select command, executed when user select a tree node")> _
    Public Property SelectCommand() As URLCommand
        Get
            Return Me.LayoutItem.GetEditor.SelectCommand
        End Get
        Set(ByVal value As URLCommand)
            ' Compared with Equals against the current command, so an equal command is not
            ' reassigned.
            If (Not Me.LayoutItem.GetEditor.SelectCommand.Equals(value)) Then
                Me.LayoutItem.GetEditor.SelectCommand = value
            End If
        End Set
    End Property

    <Category("4. Commands")> _
    <Description("Delete command, executed when user delete a tree node")> _
    Public Property DeleteCommand() As URLCommand
        Get
            Return Me.LayoutItem.GetEditor.DeleteCommand
        End Get
        Set(ByVal value As URLCommand)
            ' Same change check as SelectCommand.
            If (Not Me.LayoutItem.GetEditor.DeleteCommand.Equals(value)) Then
                Me.LayoutItem.GetEditor.DeleteCommand = value
            End If
        End Set
    End Property


    Public Overrides Function Clone() As DevExpress.XtraLayout.BasePropertyGridObjectWrapper
        ' Returns a fresh wrapper with no wrapped object of its own; nothing from this instance is
        ' copied.
        Return New velvatixTreeListLayoutItemProperties()
    End Function

End Class

''' <summary>
''' Layout item that hosts a velvatixTreeList; GetEditor is how the properties wrapper reaches it.
''' </summary>
Public Class velvatixTreeListLayoutItem
    Inherits LayoutControlItem

    ''' <summary>
    ''' Returns Nothing when the item's control is not a velvatixTreeList.
    ''' </summary>
    Public Function GetEditor() As velvatixTreeList
        Return TryCast(MyBase.Control, velvatixTreeList)
    End Function
End Class
End Namespace
