' Exposes a spreadsheet function with two required value arguments. Each evaluation creates a new
' velvatix.BO.SConv_Imp and returns its result, so the wrapper holds no state and adds no checks.
Imports DevExpress.Spreadsheet
Imports DevExpress.Spreadsheet.Functions

Namespace Spread
    ' Custom functions must inherit from the ICustomFunction interface.
    Public Class SConv
        Inherits BaseCustomFunction
        Public Sub New()

            Me.functionParameters = New ParameterInfo() {New ParameterInfo(ParameterType.Value, ParameterAttributes.Required), New ParameterInfo(ParameterType.Value, ParameterAttributes.Required)}
        End Sub
        Public Overrides Function Evaluate(ByVal parameters() As Object) As Object
            Dim func As New velvatix.BO.SConv_Imp()
            Return func.Evaluate(parameters)
        End Function

    End Class
End Namespace
