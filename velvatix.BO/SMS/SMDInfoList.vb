' velvatix.BO SMS: SMDInfoList, the stored SMS commands.

Namespace BO.SMS

    ''' <summary>The SMS commands: data-store table SMD (SmdCode, Descriptn, MsgText).</summary>
    Partial Public Class SMDInfoList
        Inherits RecordList(Of SMDInfo)

        Public Sub New()
        End Sub

        Protected Overrides ReadOnly Property TableName As String
            Get
                Return "SMD"
            End Get
        End Property

        ''' <summary>The stored SMS command of that code.</summary>
        Public Shared Function GetSMDInfo(pSmdCode As String) As SMDInfo
            Dim l As New SMDInfoList
            l.Load()
            Dim info = l.FirstOrDefault(Function(s) String.Equals(s.SmdCode, pSmdCode, StringComparison.OrdinalIgnoreCase))
            If info Is Nothing Then Throw New ArgumentException(String.Format("SMS command {0} does not exist.", pSmdCode))
            Return info
        End Function
    End Class

End Namespace
