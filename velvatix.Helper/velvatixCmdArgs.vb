''' <summary>A command for a part or a service: its shortcut, its id, an attached object and named arguments.</summary>
<Serializable()>
Public Class velvatixCmdArgs
    Public _shortCut As String = String.Empty
    Public _ID As String = String.Empty
    Public _bo As Object
    Private ReadOnly _arguments As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)

    Public Sub New()
    End Sub

    Public Sub New(pShortCut As String)
        _shortCut = pShortCut
    End Sub

    ''' <summary>A text argument is the default parameter (the id); any other object is attached as the BO.</summary>
    Public Sub New(pShortCut As String, pArg As Object)
        _shortCut = pShortCut
        If TypeOf pArg Is String Then _ID = CStr(pArg) Else _bo = pArg
    End Sub

    ''' <summary>Sets the argument pKey to pValue, adding it or replacing its value.</summary>
    Public Sub Merge(pKey As String, pValue As String)
        _arguments(pKey) = pValue
    End Sub

    Public Function GetValueByKey(pKey As String, Optional pDefault As String = "") As String
        Dim _value As String = Nothing
        Return If(_arguments.TryGetValue(pKey, _value), _value, pDefault)
    End Function

End Class
