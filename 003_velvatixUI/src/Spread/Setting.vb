' Declares three spreadsheet functions, RunAs, DAG and Setting, that each take one optional value
' argument and hand the work to their own velvatix.BO implementation class. Every call to Evaluate
' constructs a new implementation object and returns its result untouched, so the wrappers share
' no state and need no call order.
Imports DevExpress.Spreadsheet
Imports DevExpress.Spreadsheet.Functions

Namespace Spread
    ' Custom functions must inherit from the ICustomFunction interface.
	Public Class RunAs
		Inherits BaseCustomFunction
		Public Sub New()

			Me.functionParameters = New ParameterInfo() {New ParameterInfo(ParameterType.Value, ParameterAttributes.Optional)}
		End Sub
		Public Overrides Function Evaluate(ByVal parameters() As Object) As Object
            Dim func As New velvatix.BO.RunAs_Imp()
            Return func.Evaluate(parameters)
        End Function

	End Class

    ' Custom functions must inherit from the ICustomFunction interface.
	Public Class DAG
		Inherits BaseCustomFunction
		Public Sub New()

			Me.functionParameters = New ParameterInfo() {New ParameterInfo(ParameterType.Value, ParameterAttributes.Optional)}
		End Sub
		Public Overrides Function Evaluate(ByVal parameters() As Object) As Object
            ' DAG_Imp receives the array exactly as the engine passed it.
            Dim func As New velvatix.BO.DAG_Imp()
            Return func.Evaluate(parameters)
        End Function

	End Class

    ' Custom functions must inherit from the ICustomFunction interface.
	Public Class [Setting]
		Inherits BaseCustomFunction
		Public Sub New()

            ' Because the only argument is optional, the formula may be written with no arguments
            ' at all.
            Me.functionParameters = New ParameterInfo() {New ParameterInfo(ParameterType.Value, ParameterAttributes.Optional)}

		End Sub
		Public Overrides Function Evaluate(ByVal parameters() As Object) As Object
            Dim func As New velvatix.BO.Setting_Imp()
            Return func.Evaluate(parameters)
		End Function

	End Class
End Namespace
