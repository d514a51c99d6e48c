' Declares five spreadsheet functions that connect formulas to velvatix.BO period implementations.
' PERIODDIFF and PERIODOFFSET each require exactly two arguments. MONTH2PERIOD, SPeriod and
' IsPeriodClosed require one argument and accept a second, optional one. The engine uses these
' declarations to decide which argument counts a formula may use. Each Evaluate creates a new
' implementation object per call and returns its result without change, so the wrappers hold no
' shared state.
Imports DevExpress.Spreadsheet
Imports DevExpress.Spreadsheet.Functions

Namespace Spread
    ' Custom functions must inherit from the ICustomFunction interface.
    Public Class PERIODDIFF
        Inherits BaseCustomFunction
        Public Sub New()

            ' Both arguments are declared required; neither may be left out of a PERIODDIFF
            ' formula.
            Me.functionParameters = New ParameterInfo() {New ParameterInfo(ParameterType.Value, ParameterAttributes.Required), New ParameterInfo(ParameterType.Value, ParameterAttributes.Required)}
        End Sub
        Public Overrides Function Evaluate(ByVal args() As Object) As Object
            Dim ctlr As New velvatix.BO.PERIODDIFF_Imp
            Return ctlr.Evaluate(args)
        End Function
    End Class

    ' Custom functions must inherit from the ICustomFunction interface.
    Public Class PERIODOFFSET
        Inherits BaseCustomFunction
        Public Sub New()

            ' PERIODOFFSET takes the same two required arguments as PERIODDIFF, and they arrive in
            ' args in the order written in the formula.
            Me.functionParameters = New ParameterInfo() {New ParameterInfo(ParameterType.Value, ParameterAttributes.Required), New ParameterInfo(ParameterType.Value, ParameterAttributes.Required)}
        End Sub
        Public Overrides Function Evaluate(ByVal args() As Object) As Object
            Dim ctlr As New velvatix.BO.PERIODOFFSET_Imp
            Return ctlr.Evaluate(args)
        End Function
    End Class

    ' Custom functions must inherit from the ICustomFunction interface.
    Public Class MONTH2PERIOD
        Inherits BaseCustomFunction
        Public Sub New()

            ' The first value must be given; the second may be omitted.
            Me.functionParameters = New ParameterInfo() {New ParameterInfo(ParameterType.Value, ParameterAttributes.Required), New ParameterInfo(ParameterType.Value, ParameterAttributes.Optional)}
        End Sub
        Public Overrides Function Evaluate(ByVal args() As Object) As Object
            Dim ctlr As New velvatix.BO.MONTH2PERIOD_Imp
            Return ctlr.Evaluate(args)
        End Function
    End Class

    ' Custom functions must inherit from the ICustomFunction interface.
    Public Class SPeriod
        Inherits BaseCustomFunction
        Public Sub New()

            ' The required argument comes first and the optional one second, as in MONTH2PERIOD.
            Me.functionParameters = New ParameterInfo() {New ParameterInfo(ParameterType.Value, ParameterAttributes.Required), New ParameterInfo(ParameterType.Value, ParameterAttributes.Optional)}
        End Sub
        Public Overrides Function Evaluate(ByVal args() As Object) As Object
            Dim ctlr As New velvatix.BO.SPeriod_Imp
            Return ctlr.Evaluate(args)
        End Function
    End Class

    ' Custom functions must inherit from the ICustomFunction interface.
    Public Class IsPeriodClosed
        Inherits BaseCustomFunction
        Public Sub New()

            Me.functionParameters = New ParameterInfo() {New ParameterInfo(ParameterType.Value, ParameterAttributes.Required), New ParameterInfo(ParameterType.Value, ParameterAttributes.Optional)}
        End Sub
        Public Overrides Function Evaluate(ByVal args() As Object) As Object
            ' IsPeriodClosed_Imp alone decides the result; this wrapper neither reads nor checks
            ' args.
            Dim ctlr As New velvatix.BO.IsPeriodClosed_Imp
            Return ctlr.Evaluate(args)
        End Function
    End Class

End Namespace
