Imports System.Runtime.CompilerServices

''' <summary>Defaults for missing values.</summary>
Public Module StrUtilities

    ''' <summary>pDefault when pValue is missing (Nothing, DBNull or empty text), else pValue. The result has pValue's type:
    ''' "".Nz(0) gives "0", Nz(objectValue, "") gives an Object.</summary>
    <Extension()>
    Public Function Nz(Of T)(pValue As T, Optional pDefault As Object = Nothing) As T
        Dim _value As Object = pValue
        If _value Is Nothing OrElse TypeOf _value Is DBNull OrElse (TypeOf _value Is String AndAlso CStr(_value).Length = 0) Then
            Return ConvertTo(Of T)(pDefault)
        End If
        Return pValue
    End Function

    ''' <summary>pDefault when pValue is Nothing or DBNull (a database null), else pValue; empty text is kept.</summary>
    Public Function DNz(Of T)(pValue As T, Optional pDefault As Object = Nothing) As T
        Dim _value As Object = pValue
        If _value Is Nothing OrElse TypeOf _value Is DBNull Then Return ConvertTo(Of T)(pDefault)
        Return pValue
    End Function

    Private Function ConvertTo(Of T)(pValue As Object) As T
        If pValue Is Nothing OrElse TypeOf pValue Is T Then Return CType(pValue, T)
        If GetType(T) Is GetType(Object) Then Return CType(pValue, T)
        Return CType(Microsoft.VisualBasic.CompilerServices.Conversions.ChangeType(pValue, GetType(T)), T)
    End Function

End Module
