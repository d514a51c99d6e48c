Imports System.Runtime.CompilerServices

''' <summary>Defaults for missing values.</summary>
Public Module StrUtilities

    ''' <summary>pDefault (as text) when the text is Nothing or empty, else the text: "".Nz(0) gives "0".</summary>
    <Extension()>
    Public Function Nz(pValue As String, Optional pDefault As Object = Nothing) As String
        If String.IsNullOrEmpty(pValue) Then Return If(pDefault Is Nothing OrElse TypeOf pDefault Is DBNull, Nothing, pDefault.ToString())
        Return pValue
    End Function

    ''' <summary>pDefault when the value is missing (Nothing, DBNull or empty text), else the value.</summary>
    Public Function Nz(pValue As Object, Optional pDefault As Object = Nothing) As Object
        If pValue Is Nothing OrElse TypeOf pValue Is DBNull OrElse (TypeOf pValue Is String AndAlso CStr(pValue).Length = 0) Then Return pDefault
        Return pValue
    End Function

    ''' <summary>pDefault when the value is Nothing or DBNull (a database null), else the value; empty text is kept.</summary>
    Public Function DNz(pValue As Object, Optional pDefault As Object = Nothing) As Object
        If pValue Is Nothing OrElse TypeOf pValue Is DBNull Then Return pDefault
        Return pValue
    End Function

End Module
