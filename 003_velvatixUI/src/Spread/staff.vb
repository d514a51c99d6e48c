' Declares five spreadsheet functions that forward to velvatix.BO implementation classes named
' after them plus _Imp. MyStaff and MyWLO take one optional argument, StaffOf and BossOf take one
' required argument, and MyBoss takes none at all. Each call builds a new implementation object
' and returns its result, with no state shared across calls.
Imports DevExpress.Spreadsheet
Imports DevExpress.Spreadsheet.Functions

Namespace Spread
    ' Custom functions must inherit from the ICustomFunction interface.
	Public Class MyStaff
		Inherits BaseCustomFunction
		Public Sub New()

			Me.functionParameters = New ParameterInfo() {New ParameterInfo(ParameterType.Value, ParameterAttributes.Optional)}
		End Sub
		Public Overrides Function Evaluate(ByVal args() As Object) As Object
            ' MyStaff_Imp is created anew on each evaluation.
            Dim ctlr As New velvatix.BO.MyStaff_Imp
            Return ctlr.Evaluate(args)
        End Function
	End Class

    ' Custom functions must inherit from the ICustomFunction interface.
	Public Class StaffOf
		Inherits BaseCustomFunction
		Public Sub New()

			' The single argument is required for StaffOf, unlike MyStaff, where it may be
			' omitted.
			Me.functionParameters = New ParameterInfo() {New ParameterInfo(ParameterType.Value, ParameterAttributes.Required)}
		End Sub
		Public Overrides Function Evaluate(ByVal args() As Object) As Object
            Dim ctlr As New velvatix.BO.StaffOf_Imp
            Return ctlr.Evaluate(args)
        End Function
	End Class

	' Custom functions must inherit from the ICustomFunction interface.
	Public Class MyBoss
		Inherits BaseCustomFunction
		Public Sub New()

			' An empty ParameterInfo array declares a function with no arguments; MyBoss_Imp still
			' receives the args array from the engine.
			Me.functionParameters = New ParameterInfo() {}
		End Sub
		Public Overrides Function Evaluate(ByVal args() As Object) As Object
            Dim ctlr As New velvatix.BO.MyBoss_Imp
            Return ctlr.Evaluate(args)
        End Function
	End Class

	' Custom functions must inherit from the ICustomFunction interface.
	Public Class BossOf
		Inherits BaseCustomFunction
		Public Sub New()

			' BossOf, like StaffOf, needs its one argument.
			Me.functionParameters = New ParameterInfo() {New ParameterInfo(ParameterType.Value, ParameterAttributes.Required)}
		End Sub
		Public Overrides Function Evaluate(ByVal args() As Object) As Object
            Dim ctlr As New velvatix.BO.BossOf_Imp
            Return ctlr.Evaluate(args)
        End Function
	End Class

	' Custom functions must inherit from the ICustomFunction interface.
	Public Class MyWLO
		Inherits BaseCustomFunction
		Public Sub New()

			' MyWLO's argument may be left out.
			Me.functionParameters = New ParameterInfo() {New ParameterInfo(ParameterType.Value, ParameterAttributes.Optional)}
		End Sub
		Public Overrides Function Evaluate(ByVal args() As Object) As Object
            Dim ctlr As New velvatix.BO.MyWLO_Imp
            Return ctlr.Evaluate(args)
        End Function
	End Class

End Namespace
