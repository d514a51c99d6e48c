Imports velvatix.UI.Extensions
Imports velvatix.BO.Forms

Namespace Forms

    ''' <summary>
    ''' Base of the form editors that are whole controls (tree, grid): an IpbsEditor whose value, visibility, editability
    ''' and settings the subclass gives; the action columns (URL commands per column) it shows; and the form it sits in.
    ''' </summary>
    Public Class velvatixEditor
        Inherits DevExpress.XtraEditors.XtraUserControl
        Implements IpbsEditor

        Private _editable As Boolean = True
        Public ReadOnly ActionColumns As New List(Of ColumnURLCommand)
        Public Property MyCellinfo As CellInfo Implements IpbsEditor.MyCellinfo

        ''' <summary>The UserForm that holds this editor, or Nothing.</summary>
        Public Function MyUserForm() As UserForm
            Return Me.GetParent(Of UserForm)()
        End Function

        Public Overridable Function GetValueID() As String Implements IpbsEditor.GetValueID
            Return Name
        End Function

        Public Overridable Property Value As String Implements IpbsEditor.Value

        Public Overridable Function TextVisible() As Boolean Implements IpbsEditor.TextVisible
            Return False
        End Function

        Public Overridable Property Editable As Boolean Implements IpbsEditor.Editable
            Get
                Return _editable
            End Get
            Set(value As Boolean)
                _editable = value
            End Set
        End Property

        ''' <summary>Shows the value of the form's data again.</summary>
        Public Overridable Sub UpdateControlValue() Implements IpbsEditor.UpdateControlValue
        End Sub

        Public Overridable Function SaveSettings() As XElement Implements IpbsEditor.SaveSettings
            Return New XElement("velvatixControl", New XAttribute("id", GetValueID()), New XAttribute("type", Me.GetType().ToString()))
        End Function

        Public Overridable Sub RestoreSettings(ele As XElement) Implements IpbsEditor.RestoreSettings
        End Sub

        Public Overridable Sub SettingsAfterRestoring() Implements IpbsEditor.SettingsAfterRestoring
        End Sub
    End Class

End Namespace
