' Provides two spreadsheet functions, NextCode and NextSeqNo. They hand their arguments to
' velvatix.BO.NextCode_Imp and NextSeqNo_Imp and return the result, keeping nothing between calls.
Imports DevExpress.Spreadsheet
Imports DevExpress.Spreadsheet.Functions

Namespace Spread
    ' Custom functions must inherit from the ICustomFunction interface.
	Public Class NextCode
		Inherits BaseCustomFunction
		Public Sub New()

            Me.functionParameters = New ParameterInfo() {New ParameterInfo(ParameterType.Value, ParameterAttributes.Required)}
		End Sub
		Public Overrides Function Evaluate(ByVal args() As Object) As Object
            ' A new implementation object is created for every evaluation, so each cell gets its
            ' own instance.
            Dim ctlr As New velvatix.BO.NextCode_Imp
            Return ctlr.Evaluate(args)
        End Function
	End Class

    ' Custom functions must inherit from the ICustomFunction interface.
    Public Class NextSeqNo
        Inherits BaseCustomFunction
        Public Sub New()

            ' The first argument is required and the second is optional, so a formula can pass one
            ' or two values.
            Me.functionParameters = New ParameterInfo() {New ParameterInfo(ParameterType.Value, ParameterAttributes.Required), New ParameterInfo(ParameterType.Value, ParameterAttributes.Optional)}
        End Sub
        Public Overrides Function Evaluate(ByVal args() As Object) As Object
            Dim ctlr As New velvatix.BO.NextSeqNo_Imp
            Return ctlr.Evaluate(args)
        End Function
    End Class
End Namespace
