' Declares three spreadsheet functions that pass their arguments to velvatix.BO implementation
' classes. PadLeft and PadRight take two required values and an optional third, and Cindex takes
' exactly two required values. Each evaluation creates a new implementation object and returns its
' result unchanged.
Imports DevExpress.Spreadsheet
Imports DevExpress.Spreadsheet.Functions

Namespace Spread
    ' Custom functions must inherit from the ICustomFunction interface.
	Public Class PadLeft
		Inherits BaseCustomFunction
		Public Sub New()

			' The declaration is two required values followed by one optional value. PadRight uses
			' the same list, so changing one without the other makes the pair accept different
			' argument counts.
			Me.functionParameters = New ParameterInfo() {New ParameterInfo(ParameterType.Value, ParameterAttributes.Required), New ParameterInfo(ParameterType.Value, ParameterAttributes.Required), New ParameterInfo(ParameterType.Value, ParameterAttributes.Optional)}
		End Sub
		Public Overrides Function Evaluate(ByVal args() As Object) As Object
            Dim ctlr As New velvatix.BO.PadLeft_Imp
            Return ctlr.Evaluate(args)
        End Function
	End Class

	' Custom functions must inherit from the ICustomFunction interface.
	Public Class PadRight
		Inherits BaseCustomFunction
		Public Sub New()

			Me.functionParameters = New ParameterInfo() {New ParameterInfo(ParameterType.Value, ParameterAttributes.Required), New ParameterInfo(ParameterType.Value, ParameterAttributes.Required), New ParameterInfo(ParameterType.Value, ParameterAttributes.Optional)}
		End Sub
		Public Overrides Function Evaluate(ByVal args() As Object) As Object
            Dim ctlr As New velvatix.BO.PadRight_Imp
            Return ctlr.Evaluate(args)
        End Function
	End Class

	Public Class Cindex
		Inherits BaseCustomFunction

		Public Sub New()
			Me.functionParameters = New ParameterInfo() { New ParameterInfo(ParameterType.Value, ParameterAttributes.Required), New ParameterInfo(ParameterType.Value, ParameterAttributes.Required)}
		End Sub
		Public Overrides Function Evaluate(ByVal args() As Object) As Object
            ' Cindex_Imp gets both arguments in the order the formula lists them.
            Dim ctlr As New velvatix.BO.Cindex_Imp
            Return ctlr.Evaluate(args)
        End Function
	End Class

End Namespace
