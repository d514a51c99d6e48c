''' <summary>A business rule stopped the work; its message is meant for the user.</summary>
<Serializable()>
Public Class BusinessRuleException
    Inherits ApplicationException

    Public Sub New(pMessage As String)
        MyBase.New(pMessage)
    End Sub
End Class

''' <summary>Stops the work when a business rule is broken.</summary>
Public NotInheritable Class ExceptionThower
    Private Sub New()
    End Sub

    ''' <summary>Throws a BusinessRuleException with the message pFormat formatted with pParams.</summary>
    Public Shared Sub BusinessRuleStop(pFormat As String, ParamArray pParams() As Object)
        Throw New BusinessRuleException(If(pParams Is Nothing OrElse pParams.Length = 0, pFormat, String.Format(pFormat, pParams)))
    End Sub
End Class
