Imports System.Reflection

Namespace RTTI

    ''' <summary>Calls methods that an object may or may not have.</summary>
    Public NotInheritable Class velvatixMethodCaller
        Private Sub New()
        End Sub

        ''' <summary>The result of pObject.pMethodName(pArgs) when the object has a public method of that name taking that
        ''' many arguments; Nothing when it has none.</summary>
        Public Shared Function CallMethodIfImplemented(pObject As Object, pMethodName As String, ParamArray pArgs() As Object) As Object
            If pObject Is Nothing OrElse String.IsNullOrEmpty(pMethodName) Then Return Nothing
            Dim _args = If(pArgs, New Object() {})
            Dim _method = pObject.GetType().GetMethods(BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.Static).
                FirstOrDefault(Function(m) m.Name.Equals(pMethodName, StringComparison.OrdinalIgnoreCase) AndAlso m.GetParameters().Length = _args.Length)
            If _method Is Nothing Then Return Nothing
            Dim _parameters = _method.GetParameters()
            Dim _converted(_args.Length - 1) As Object
            For _i = 0 To _args.Length - 1
                Dim _type = _parameters(_i).ParameterType
                _converted(_i) = If(_args(_i) Is Nothing OrElse _type.IsInstanceOfType(_args(_i)), _args(_i),
                                    Microsoft.VisualBasic.CompilerServices.Conversions.ChangeType(_args(_i), _type))
            Next
            Return _method.Invoke(If(_method.IsStatic, Nothing, pObject), _converted)
        End Function
    End Class

End Namespace
