' Stand-in for DevExpress.Spreadsheet.Functions (custom spreadsheet functions) and DevExpress.Export.Xl.
Namespace DevExpress.Spreadsheet.Functions

    Public Enum ParameterType
        Value
        Reference
        Array
        Any
    End Enum

    Public Enum ParameterAttributes
        Required
        [Optional]
    End Enum

    Public Class ParameterInfo
        Public ReadOnly Property Type As ParameterType
        Public ReadOnly Property Attributes As ParameterAttributes
        Public Sub New(pType As ParameterType, Optional pAttributes As ParameterAttributes = ParameterAttributes.Required)
            Type = pType : Attributes = pAttributes
        End Sub
    End Class

    ''' <summary>One argument or result of a function: empty, a number, a text, a Boolean or an error text.</summary>
    Partial Public Class ParameterValue
        ''' <summary>
        ''' This value holds only empty, a number, a text or a Boolean, with an error kept as text
        ''' in ErrorText; DevExpress values can also be arrays and cell ranges, which custom
        ''' functions here never receive.
        ''' </summary>
        Private _value As Object
        Public Shared ReadOnly Property Empty As ParameterValue
            Get
                Return New ParameterValue
            End Get
        End Property
        Public Property NumericValue As Double
            Get
                Return If(TypeOf _value Is Double, CDbl(_value), If(TypeOf _value Is Boolean, If(CBool(_value), 1.0, 0.0), 0.0))
            End Get
            Set(value As Double)
                _value = value
            End Set
        End Property
        Public Property TextValue As String
            Get
                Return If(TypeOf _value Is String, CStr(_value), Nothing)
            End Get
            Set(value As String)
                _value = value
            End Set
        End Property
        Public Property BooleanValue As Boolean
            Get
                Return TypeOf _value Is Boolean AndAlso CBool(_value)
            End Get
            Set(value As Boolean)
                _value = value
            End Set
        End Property
        Public Property ErrorText As String
        Public ReadOnly Property IsNumeric As Boolean
            Get
                Return TypeOf _value Is Double
            End Get
        End Property
        Public ReadOnly Property IsText As Boolean
            Get
                Return TypeOf _value Is String
            End Get
        End Property
        Public ReadOnly Property IsBoolean As Boolean
            Get
                Return TypeOf _value Is Boolean
            End Get
        End Property
        Public ReadOnly Property IsError As Boolean
            Get
                Return ErrorText IsNot Nothing
            End Get
        End Property
        Public ReadOnly Property IsEmpty As Boolean
            Get
                Return _value Is Nothing AndAlso ErrorText Is Nothing
            End Get
        End Property
        ''' <summary>The plain value: a Double, String, Boolean, or Nothing when empty.</summary>
        Public Function ToObject() As Object
            Return _value
        End Function
        Public Shared Function FromObject(pValue As Object) As ParameterValue
            Dim _pv As New ParameterValue
            _pv.SetObject(pValue)
            Return _pv
        End Function
        ''' <summary>Takes a plain value: numbers, dates (as serial numbers) and time spans become Double.</summary>
        Protected Sub SetObject(pValue As Object)
            If pValue Is Nothing OrElse TypeOf pValue Is DBNull Then
                _value = Nothing
            ElseIf TypeOf pValue Is Boolean OrElse TypeOf pValue Is String Then
                _value = pValue
            ElseIf TypeOf pValue Is Date Then
                _value = CDate(pValue).ToOADate()
            ElseIf TypeOf pValue Is TimeSpan Then
                _value = CType(pValue, TimeSpan).TotalDays
            ElseIf TypeOf pValue Is IConvertible AndAlso Microsoft.VisualBasic.IsNumeric(pValue) Then
                _value = Convert.ToDouble(pValue)
            Else
                _value = pValue.ToString()
            End If
        End Sub
        Public Overrides Function ToString() As String
            If ErrorText IsNot Nothing Then Return ErrorText
            If _value Is Nothing Then Return String.Empty
            If TypeOf _value Is Boolean Then Return If(CBool(_value), "TRUE", "FALSE")
            Return Convert.ToString(_value, Globalization.CultureInfo.InvariantCulture)
        End Function
    End Class

    ''' <summary>Where a function is evaluated: the sheet and the cell (0-based) holding the formula.</summary>
    Public Class EvaluationContext
        Public Property Sheet As Worksheet
        Public Property Row As Integer
        Public Property Column As Integer
    End Class

    Public Interface IFunction
        ReadOnly Property Name As String
        ReadOnly Property Parameters As ParameterInfo()
        ReadOnly Property ReturnType As ParameterType
        ReadOnly Property [Volatile] As Boolean
        Function Evaluate(parameters As IList(Of ParameterValue), context As EvaluationContext) As ParameterValue
        Function GetName(culture As Globalization.CultureInfo) As String
    End Interface

    Public Interface ICustomFunction
        Inherits IFunction
    End Interface

End Namespace

Namespace DevExpress.Export.Xl
End Namespace
