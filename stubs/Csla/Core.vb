' Stand-in for Csla.Core, Csla.Validation and Csla.Data: the business-object base with edit levels, new/dirty/valid
' state and broken rules, saving through an overridable DataPortal-like Save, and property setting by name.
Imports System.ComponentModel

Namespace Csla.Validation
    ''' <summary>
    ''' Csla's RuleSeverity also has Information, which this stub lacks, so only errors and warnings
    ''' exist here.
    ''' </summary>
    Public Enum RuleSeverity
        [Error] = 0
        Warning = 1
    End Enum

    Public Class BrokenRule
        Public Sub New(ruleName As String, description As String, [property] As String, severity As RuleSeverity)
            Me.RuleName = ruleName : Me.Description = description : Me.Property = [property] : Me.Severity = severity
        End Sub
        Public ReadOnly Property RuleName As String
        Public ReadOnly Property Description As String
        Public ReadOnly Property [Property] As String
        Public ReadOnly Property Severity As RuleSeverity
    End Class

    ''' <summary>The rules an object breaks; ToString lists the error descriptions one per line.</summary>
    Public Class BrokenRulesCollection
        Inherits List(Of BrokenRule)
        Public ReadOnly Property ErrorCount As Integer
            Get
                Return Me.Where(Function(r) r.Severity = RuleSeverity.Error).Count()
            End Get
        End Property
        Public Function GetFirstBrokenRule([property] As String) As BrokenRule
            Return Me.FirstOrDefault(Function(r) r.Property = [property])
        End Function
        Public Overrides Function ToString() As String
            Return String.Join(Environment.NewLine, Me.Where(Function(r) r.Severity = RuleSeverity.Error).Select(Function(r) r.Description))
        End Function
    End Class

    ''' <summary>Thrown when an object that is not valid is saved.</summary>
    Public Class ValidationException
        Inherits Exception
        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
    End Class
End Namespace

Namespace Csla.Core
    Public Interface ISavable
        Function Save() As Object
    End Interface

    Public Interface IEditableBusinessObject
        ReadOnly Property IsNew As Boolean
        ReadOnly Property IsDirty As Boolean
        ReadOnly Property IsValid As Boolean
        Sub BeginEdit()
        Sub CancelEdit()
        Sub ApplyEdit()
    End Interface

    ''' <summary>
    ''' Base of editable business objects: state (new, dirty, deleted), rules (BrokenRulesCollection, IsValid) and an
    ''' undo of one edit level (values of the public writable properties kept on BeginEdit).
    ''' </summary>
    Public MustInherit Class BusinessBase
        Implements IEditableBusinessObject, ISavable, IDataErrorInfo
        Private _isNew As Boolean = True
        Private _isDirty As Boolean = True
        Private _isDeleted As Boolean
        Private _snapshot As Dictionary(Of String, Object)
        Public ReadOnly Property BrokenRulesCollection As New Validation.BrokenRulesCollection

        Public ReadOnly Property IsNew As Boolean Implements IEditableBusinessObject.IsNew
            Get
                Return _isNew
            End Get
        End Property
        Public Overridable ReadOnly Property IsDirty As Boolean Implements IEditableBusinessObject.IsDirty
            Get
                Return _isDirty
            End Get
        End Property
        Public Overridable ReadOnly Property IsValid As Boolean Implements IEditableBusinessObject.IsValid
            Get
                ' Reruns CheckRules on every read, whereas Csla checks rules as properties change
                ' and IsValid only reads the broken rules.
                CheckRules()
                Return BrokenRulesCollection.ErrorCount = 0
            End Get
        End Property
        Public Overridable ReadOnly Property IsSavable As Boolean
            Get
                Return IsDirty AndAlso IsValid
            End Get
        End Property

        ''' <summary>Fills BrokenRulesCollection; each object adds its own rules.</summary>
        Protected Overridable Sub CheckRules()
        End Sub

        Protected Sub MarkOld()
            _isNew = False : _isDirty = False
        End Sub
        Protected Sub MarkDirty()
            _isDirty = True
        End Sub
        Public Sub Delete()
            _isDeleted = True : _isDirty = True
        End Sub

        ''' <summary>
        ''' Keeps a single snapshot of public writable properties, so a second BeginEdit overwrites
        ''' the first, unlike Csla, which stacks one snapshot per edit level.
        ''' </summary>
        Public Sub BeginEdit() Implements IEditableBusinessObject.BeginEdit
            _snapshot = New Dictionary(Of String, Object)
            For Each p In Me.GetType().GetProperties().Where(Function(x) x.CanRead AndAlso x.CanWrite AndAlso x.GetIndexParameters().Length = 0)
                _snapshot(p.Name) = p.GetValue(Me, Nothing)
            Next
        End Sub

        Public Sub CancelEdit() Implements IEditableBusinessObject.CancelEdit
            If _snapshot Is Nothing Then Return
            For Each kv In _snapshot
                Me.GetType().GetProperty(kv.Key).SetValue(Me, kv.Value, Nothing)
            Next
            _snapshot = Nothing
        End Sub

        Public Sub ApplyEdit() Implements IEditableBusinessObject.ApplyEdit
            _snapshot = Nothing
        End Sub

        ''' <summary>Saves the object (DataPortal_Insert/Update/DeleteSelf of the subclass) and returns it.</summary>
        Public Overridable Function Save() As Object Implements ISavable.Save
            If Not IsValid Then Throw New Validation.ValidationException(BrokenRulesCollection.ToString())
            If _isDeleted Then
                DataPortal_DeleteSelf()
            ElseIf _isNew Then
                DataPortal_Insert()
            Else
                DataPortal_Update()
            End If
            MarkOld()
            ' Returns this same instance, whereas Csla's Save returns the object coming back from
            ' the data portal, which can be a new copy.
            Return Me
        End Function

        Protected Overridable Sub DataPortal_Insert()
            Throw New NotSupportedException("Insert is not supported by " & Me.GetType().Name)
        End Sub
        Protected Overridable Sub DataPortal_Update()
            Throw New NotSupportedException("Update is not supported by " & Me.GetType().Name)
        End Sub
        Protected Overridable Sub DataPortal_DeleteSelf()
            Throw New NotSupportedException("Delete is not supported by " & Me.GetType().Name)
        End Sub

        Private ReadOnly Property [Error] As String Implements IDataErrorInfo.Error
            Get
                Return If(IsValid, String.Empty, BrokenRulesCollection.ToString())
            End Get
        End Property

        Private ReadOnly Property Item(columnName As String) As String Implements IDataErrorInfo.Item
            Get
                CheckRules()
                Return If(BrokenRulesCollection.GetFirstBrokenRule(columnName)?.Description, String.Empty)
            End Get
        End Property
    End Class
End Namespace

Namespace Csla.Data
    Public NotInheritable Class DataMapper
        Private Sub New()
        End Sub

        ''' <summary>Sets the named property (ignoring case), converting the value to the property's type.</summary>
        Public Shared Sub SetPropertyValue(target As Object, propertyName As String, value As Object)
            Dim p = target.GetType().GetProperty(propertyName, Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance Or Reflection.BindingFlags.IgnoreCase)
            If p Is Nothing OrElse Not p.CanWrite Then Throw New ArgumentException(String.Format("{0} has no property {1}", target.GetType().Name, propertyName))
            Dim t = If(Nullable.GetUnderlyingType(p.PropertyType), p.PropertyType)
            ' Convert.ChangeType throws for text going to an enum, which Csla's DataMapper
            ' coerces.
            Dim v = If(value Is Nothing OrElse value Is DBNull.Value OrElse t Is GetType(Object), value, Convert.ChangeType(value, t))
            p.SetValue(target, v, Nothing)
        End Sub
    End Class
End Namespace
