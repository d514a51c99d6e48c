' Declares four spreadsheet functions that share one shape. The constructor fills
' functionParameters with the argument list the spreadsheet engine should accept. Evaluate builds
' a new matching velvatix.BO implementation object on every call and returns whatever that
' object's Evaluate returns. DayCount, WDayCount and HDayCount each take up to two optional
' arguments, so a formula may call them with none. ADayCount needs two arguments and accepts a
' third. No state is kept between calls.
Imports DevExpress.Spreadsheet
Imports DevExpress.Spreadsheet.Functions

Namespace Spread
    ' Custom functions must inherit from the ICustomFunction interface.
	Public Class DayCount
		Inherits BaseCustomFunction
		Public Sub New()

			' A formula may leave out either argument, so the implementation is reached with
			' whatever the engine supplies for omitted values.
			Me.functionParameters = New ParameterInfo() {New ParameterInfo(ParameterType.Value, ParameterAttributes.Optional), New ParameterInfo(ParameterType.Value, ParameterAttributes.Optional)}
		End Sub
		Public Overrides Function Evaluate(ByVal parameters() As Object) As Object
            Dim func As New velvatix.BO.DayCount_Imp()
            Return func.Evaluate(parameters)
        End Function

	End Class

    ' Custom functions must inherit from the ICustomFunction interface.
	Public Class WDayCount
		Inherits BaseCustomFunction
		Public Sub New()

			Me.functionParameters = New ParameterInfo() {New ParameterInfo(ParameterType.Value, ParameterAttributes.Optional), New ParameterInfo(ParameterType.Value, ParameterAttributes.Optional)}
		End Sub
		Public Overrides Function Evaluate(ByVal parameters() As Object) As Object
            Dim func As New velvatix.BO.WDayCount_Imp()
            Return func.Evaluate(parameters)
        End Function

	End Class

    ' Custom functions must inherit from the ICustomFunction interface.
	Public Class HDayCount
		Inherits BaseCustomFunction
		Public Sub New()

			Me.functionParameters = New ParameterInfo() {New ParameterInfo(ParameterType.Value, ParameterAttributes.Optional), New ParameterInfo(ParameterType.Value, ParameterAttributes.Optional)}
		End Sub
		Public Overrides Function Evaluate(ByVal parameters() As Object) As Object
            Dim func As New velvatix.BO.HDayCount_Imp()
            Return func.Evaluate(parameters)
        End Function

	End Class

    ' Custom functions must inherit from the ICustomFunction interface.
	Public Class ADayCount
		Inherits BaseCustomFunction
		Public Sub New()

            ' The first two arguments are required and the third is optional. Changing this order
            ' or count changes which formulas the engine accepts before ADayCount_Imp is reached.
            Me.functionParameters = New ParameterInfo() {New ParameterInfo(ParameterType.Value, ParameterAttributes.Required), New ParameterInfo(ParameterType.Value, ParameterAttributes.Required), New ParameterInfo(ParameterType.Value, ParameterAttributes.Optional)}
		End Sub
		Public Overrides Function Evaluate(ByVal parameters() As Object) As Object
            ' A new instance is made for each evaluation, so nothing carries over from one cell to
            ' the next.
            Dim func As New velvatix.BO.ADayCount_Imp()

            Return func.Evaluate(parameters)
		End Function

	End Class
End Namespace
