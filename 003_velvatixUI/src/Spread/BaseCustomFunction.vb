Option Explicit On
Imports DevExpress.Spreadsheet.Functions
Imports velvatix.Helper
Namespace Spread
''' <summary>
''' Base class che implementa un CustomFunction per uso in Spreadsheet controls
''' </summary>
''' <remarks>
'''implementato tramite parameter array per ora semplificato
'''a soli numberi..successivamente andra' generalizzato con il type della function
'''parameter che puo' essere anche una references osolo valore
'''il name della funzione deve avere nometns.namefunzioin per ora
'''ex namespac.Funzione perfetto conm <funcname>Nationality.Functions.RELRES</funcname> 
'''namespace e class name separati da un punto e il nome della functionn aandra'
'''il name deve essere nota dicitura codice formattazione per matching con 
'''formula scritta in spreadsheet
'''</remarks>
Public Class BaseCustomFunction
    Implements ICustomFunction

    ''' <summary>
    ''' Subclasses must fill this; Parameters returns the array itself and is Nothing until set.
    ''' </summary>
    Protected functionParameters() As ParameterInfo

    ''' <summary>
    ''' Only a number becomes a number: a Boolean stays a Boolean and a text such as "0012" stays text.
    ''' Nothing becomes empty text, and anything else is converted to text.
    ''' </summary>
    Public Function Evaluate(parameters As IList(Of ParameterValue), context As EvaluationContext) As ParameterValue Implements ICustomFunction.Evaluate
        Dim res As Object = Evaluate(parameters.ToArray)
        Dim pv As ParameterValue
        If IsNumeric(res) AndAlso Not TypeOf res Is String AndAlso Not TypeOf res Is Boolean Then
            pv = New ParameterValue
            pv.NumericValue = CType(res, Double)
            Return pv
        ElseIf IsNothing(res) Then
            pv = New ParameterValue
            pv.TextValue = String.Empty
            Return pv
        ElseIf TypeOf res Is Boolean Then
            pv = New ParameterValue
            pv.BooleanValue = CType(res, Boolean)
            Return pv
        Else
            pv = New ParameterValue
            pv.TextValue = StrUtilities.DNz(res, String.Empty)
            Return pv
        End If
    End Function

    ''' <summary>
    ''' Override to compute the result; this default returns Nothing, which shows as empty text.
    ''' </summary>
    Public Overridable Function Evaluate(parameters() As Object) As Object
        Return Nothing
    End Function

    Public Function GetName(culture As System.Globalization.CultureInfo) As String Implements DevExpress.Spreadsheet.Functions.ICustomFunction.GetName
        Return Name
    End Function

    Public ReadOnly Property Name As String Implements DevExpress.Spreadsheet.Functions.ICustomFunction.Name
        Get
            ' The formula name comes from the runtime type name, so renaming the subclass changes
            ' what users type in cells. GetName ignores culture.
            Return Me.GetType().ToString.Leaf
        End Get
    End Property

    Public ReadOnly Property Parameters As ParameterInfo() Implements DevExpress.Spreadsheet.Functions.ICustomFunction.Parameters
        Get
            Return Me.functionParameters
        End Get
    End Property

    Public ReadOnly Property ReturnType As ParameterType Implements DevExpress.Spreadsheet.Functions.ICustomFunction.ReturnType
        Get
            Return ParameterType.Reference
        End Get
    End Property

    Public ReadOnly Property [Volatile] As Boolean Implements DevExpress.Spreadsheet.Functions.ICustomFunction.Volatile
        Get
            ' Not volatile, so the cell is recalculated only when its inputs change.
            Return False
        End Get
    End Property
End Class
End Namespace
