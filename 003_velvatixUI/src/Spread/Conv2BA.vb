' Exposes a two-argument spreadsheet function whose result comes entirely from
' velvatix.BO.Conv2BA_Imp: the constructor declares both arguments as required values, and
' Evaluate forwards the argument array unchanged.
Imports DevExpress.Spreadsheet
Imports DevExpress.Spreadsheet.Functions

Namespace Spread
    ' Custom functions must inherit from the ICustomFunction interface.
	Public Class Conv2BA
		Inherits BaseCustomFunction
		Public Sub New()
			Me.functionParameters = New ParameterInfo() { New ParameterInfo(ParameterType.Value, ParameterAttributes.Required), New ParameterInfo(ParameterType.Value, ParameterAttributes.Required) }
		End Sub
		Public Overrides Function Evaluate(ByVal parameters() As Object) As Object
			Dim func As New velvatix.BO.Conv2BA_Imp()

			Return func.Evaluate(parameters)
		End Function

	End Class
End Namespace
