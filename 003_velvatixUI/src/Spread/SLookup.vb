' Bridges a three-argument spreadsheet function to velvatix.BO.SLookup_Imp, with the third
' argument optional.
Imports DevExpress.Spreadsheet
Imports DevExpress.Spreadsheet.Functions

Namespace Spread
    ' Custom functions must inherit from the ICustomFunction interface.
    Public Class SLookup
        Inherits BaseCustomFunction
        Public Sub New()

            Me.functionParameters = New ParameterInfo() {New ParameterInfo(ParameterType.Value), New ParameterInfo(ParameterType.Value), New ParameterInfo(ParameterType.Value, ParameterAttributes.Optional)}
        End Sub
        Public Overrides Function Evaluate(ByVal parameters() As Object) As Object
            Dim func As New velvatix.BO.SLookup_Imp()
            ' ToArray hands the implementation a new copy of the argument array, so anything it
            ' writes into that array does not reach the caller's array.
            Return func.Evaluate(parameters.ToArray())
        End Function

    End Class
End Namespace
