''' <summary>
''' Carries a code string, an untyped payload and a string dictionary; the constructor starts the
''' code empty and leaves the other two Nothing, so callers must create the dictionary before adding
''' to it.
''' </summary>
Public Class RD_ParamsBag

#Region " Public Fields "
    Public RdCode As String
    Public Data As Object
    Public Dic As Dictionary(Of String, String)
#End Region

    Public Sub New()
        RdCode = String.Empty
        Data = Nothing
        Dic = Nothing
    End Sub

End Class
