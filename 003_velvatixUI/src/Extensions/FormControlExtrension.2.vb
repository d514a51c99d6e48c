Imports System.Runtime.CompilerServices

Namespace Extensions
<HideModuleName()> _
Module FormControlExtrension

    ''' <summary>
    ''' Checks the control itself first, then each parent in turn; returns Nothing when none is a T.
    ''' </summary>
    <Extension()>
    Public Function GetParent(Of T)(ByVal ctrl As Control) As T
        If TypeOf ctrl Is T Then
            Return CType(CObj(ctrl), T)
        Else
            If ctrl.Parent IsNot Nothing Then
                Return GetParent(Of T)(ctrl.Parent)
            Else
                Return Nothing
            End If

        End If

    End Function


End Module
End Namespace
