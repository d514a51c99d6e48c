Imports System.IO

''' <summary>The licence of this installation: the modules its serial allows.</summary>
''' <remarks>The serial is read from the file velvatix.serial beside the program. A serial can only be trusted once its
''' signature is checked with the vendor's key, which this build does not have: so no module is licensed, whatever the
''' file holds, and the licensed modules stay off.</remarks>
Public Class PhoebusSerialInfo
    Private ReadOnly _modules As New List(Of String)

    Private Sub New()
    End Sub

    ''' <summary>The codes of the licensed modules (AM, CM, ...).</summary>
    Public ReadOnly Property SerializedModules As List(Of String)
        Get
            Return _modules
        End Get
    End Property

    Public Shared ReadOnly Property SerialFileName As String
        Get
            Return Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "velvatix.serial")
        End Get
    End Property

    ''' <summary>The licence of this installation; without a verified serial, one with no module.</summary>
    Public Shared Function FetchSerialInfo() As PhoebusSerialInfo
        Dim _info As New PhoebusSerialInfo()
        If File.Exists(SerialFileName) Then
            TextLogger.Log("Serial file {0} can not be verified: no module is licensed", SerialFileName)
        End If
        Return _info
    End Function
End Class
