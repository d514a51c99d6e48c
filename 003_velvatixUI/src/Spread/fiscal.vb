' Declares twelve spreadsheet functions that all follow the same pattern. The constructor sets
' functionParameters to a single optional value argument. Evaluate creates a new velvatix.BO
' object with the matching _Imp suffix and returns its result unchanged. Because the argument is
' optional, each function can be used in a formula with zero or one argument. Nothing is cached or
' shared, so calls can happen in any order, and each cell's result depends only on what the
' implementation computes for the arguments it receives.
Imports DevExpress.Spreadsheet
Imports DevExpress.Spreadsheet.Functions

Namespace Spread
    ' Custom functions must inherit from the ICustomFunction interface.
    Public Class FP
        Inherits BaseCustomFunction
        Public Sub New()

            ' Adding a second ParameterInfo here would let formulas pass two values, and FP_Imp
            ' would then receive both in args.
            Me.functionParameters = New ParameterInfo() {New ParameterInfo(ParameterType.Value, ParameterAttributes.Optional)}
        End Sub
        Public Overrides Function Evaluate(ByVal args() As Object) As Object
            ' FP_Imp is created per evaluation, so any setup it performs in its constructor
            ' repeats for every cell that uses FP.
            Dim ctlr As New velvatix.BO.FP_Imp
            Return ctlr.Evaluate(args)
        End Function
    End Class

    ' Custom functions must inherit from the ICustomFunction interface.
    Public Class PA
        Inherits BaseCustomFunction
        Public Sub New()

            ' PA uses the same single optional argument as FP; keep this declaration in step with
            ' what PA_Imp reads from args.
            Me.functionParameters = New ParameterInfo() {New ParameterInfo(ParameterType.Value, ParameterAttributes.Optional)}
        End Sub
        Public Overrides Function Evaluate(ByVal args() As Object) As Object
            ' The args array object itself is handed on, not copied, so PA_Imp sees exactly the
            ' values the engine passed.
            Dim ctlr As New velvatix.BO.PA_Imp
            Return ctlr.Evaluate(args)
        End Function
    End Class

    ' Custom functions must inherit from the ICustomFunction interface.
    Public Class PE
        Inherits BaseCustomFunction
        Public Sub New()

            ' With one optional argument, PE() with empty parentheses is a valid formula and still
            ' reaches PE_Imp.
            Me.functionParameters = New ParameterInfo() {New ParameterInfo(ParameterType.Value, ParameterAttributes.Optional)}
        End Sub
        Public Overrides Function Evaluate(ByVal args() As Object) As Object
            Dim ctlr As New velvatix.BO.PE_Imp
            Return ctlr.Evaluate(args)
        End Function
    End Class

    ' Custom functions must inherit from the ICustomFunction interface.
    Public Class PH
        Inherits BaseCustomFunction
        Public Sub New()

            ' PH mirrors PE in its declaration; only the implementation class behind it differs.
            Me.functionParameters = New ParameterInfo() {New ParameterInfo(ParameterType.Value, ParameterAttributes.Optional)}
        End Sub
        Public Overrides Function Evaluate(ByVal args() As Object) As Object
            ' Whatever PH_Imp returns, including an error value, goes back to the cell without
            ' inspection.
            Dim ctlr As New velvatix.BO.PH_Imp
            Return ctlr.Evaluate(args)
        End Function
    End Class

    ' Custom functions must inherit from the ICustomFunction interface.
    Public Class PN
        Inherits BaseCustomFunction
        Public Sub New()

            ' PN also accepts zero or one argument.
            Me.functionParameters = New ParameterInfo() {New ParameterInfo(ParameterType.Value, ParameterAttributes.Optional)}
        End Sub
        Public Overrides Function Evaluate(ByVal args() As Object) As Object
            Dim ctlr As New velvatix.BO.PN_Imp
            Return ctlr.Evaluate(args)
        End Function
    End Class

    ' Custom functions must inherit from the ICustomFunction interface.
    Public Class QAF
        Inherits BaseCustomFunction
        Public Sub New()

            ' The Q-prefixed functions that follow share this one-optional-argument declaration
            ' with the P-prefixed ones above.
            Me.functionParameters = New ParameterInfo() {New ParameterInfo(ParameterType.Value, ParameterAttributes.Optional)}
        End Sub
        Public Overrides Function Evaluate(ByVal args() As Object) As Object
            ' No result conversion happens here: the type QAF_Imp returns is the type the
            ' spreadsheet sees.
            Dim ctlr As New velvatix.BO.QAF_Imp
            Return ctlr.Evaluate(args)
        End Function
    End Class

    ' Custom functions must inherit from the ICustomFunction interface.
    Public Class QAT
        Inherits BaseCustomFunction
        Public Sub New()

            Me.functionParameters = New ParameterInfo() {New ParameterInfo(ParameterType.Value, ParameterAttributes.Optional)}
        End Sub
        Public Overrides Function Evaluate(ByVal args() As Object) As Object
            ' QAT differs from QAF only in handing the call to QAT_Imp.
            Dim ctlr As New velvatix.BO.QAT_Imp
            Return ctlr.Evaluate(args)
        End Function
    End Class

    ' Custom functions must inherit from the ICustomFunction interface.
    Public Class QEF
        Inherits BaseCustomFunction
        Public Sub New()

            Me.functionParameters = New ParameterInfo() {New ParameterInfo(ParameterType.Value, ParameterAttributes.Optional)}
        End Sub
        Public Overrides Function Evaluate(ByVal args() As Object) As Object
            ' QEF_Imp gets the args array with no validation done in this wrapper.
            Dim ctlr As New velvatix.BO.QEF_Imp
            Return ctlr.Evaluate(args)
        End Function
    End Class

    ' Custom functions must inherit from the ICustomFunction interface.
    Public Class QET
        Inherits BaseCustomFunction
        Public Sub New()

            Me.functionParameters = New ParameterInfo() {New ParameterInfo(ParameterType.Value, ParameterAttributes.Optional)}
        End Sub
        Public Overrides Function Evaluate(ByVal args() As Object) As Object
            Dim ctlr As New velvatix.BO.QET_Imp
            Return ctlr.Evaluate(args)
        End Function
    End Class

    ' Custom functions must inherit from the ICustomFunction interface.
    Public Class QHF
        Inherits BaseCustomFunction
        Public Sub New()

            Me.functionParameters = New ParameterInfo() {New ParameterInfo(ParameterType.Value, ParameterAttributes.Optional)}
        End Sub
        Public Overrides Function Evaluate(ByVal args() As Object) As Object
            ' QHF hands the call to QHF_Imp; its argument list must stay a single optional value
            ' unless the implementation changes too.
            Dim ctlr As New velvatix.BO.QHF_Imp
            Return ctlr.Evaluate(args)
        End Function
    End Class

    ' Custom functions must inherit from the ICustomFunction interface.
    Public Class QHT
        Inherits BaseCustomFunction
        Public Sub New()

            Me.functionParameters = New ParameterInfo() {New ParameterInfo(ParameterType.Value, ParameterAttributes.Optional)}
        End Sub
        Public Overrides Function Evaluate(ByVal args() As Object) As Object
            Dim ctlr As New velvatix.BO.QHT_Imp
            Return ctlr.Evaluate(args)
        End Function
    End Class

    ' Custom functions must inherit from the ICustomFunction interface.
    Public Class QNF
        Inherits BaseCustomFunction
        Public Sub New()

            Me.functionParameters = New ParameterInfo() {New ParameterInfo(ParameterType.Value, ParameterAttributes.Optional)}
        End Sub
        Public Overrides Function Evaluate(ByVal args() As Object) As Object
            ' QNF returns QNF_Imp's result as is.
            Dim ctlr As New velvatix.BO.QNF_Imp
            Return ctlr.Evaluate(args)
        End Function
    End Class

End Namespace
