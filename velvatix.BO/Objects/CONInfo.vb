' velvatix.BO core: CONInfo, the database connections that commands name.

Namespace BO

    ''' <summary>A database connection by code: data-store table CON (ConCode, ConStr). The data store stands in for the
    ''' database, so the connection of an empty code is the data store's ("Data Source=&lt;data folder&gt;").</summary>
    Partial Public Class CONInfo

        Public Sub New()
        End Sub

        Public Property ConCode As String = String.Empty
        Public Property ConStr As String = String.Empty

        ''' <summary>The data store's connection text.</summary>
        Public Shared ReadOnly Property DataStoreConnection As String
            Get
                Return "Data Source=" & StoreSettings.DataFolder
            End Get
        End Property

        ''' <summary>The connection text of the code (a command's DbConnection); the data store's for an empty code.</summary>
        Public Shared Function Get_Connection(pConCode As String) As String
            If String.IsNullOrWhiteSpace(pConCode) Then Return DataStoreConnection
            Dim c = New StoreRecords(Of CONInfo)("CON").FirstOrDefault(Function(x) String.Equals(x.ConCode, pConCode.Trim(), StringComparison.OrdinalIgnoreCase))
            If c Is Nothing Then Throw New ArgumentException(String.Format("Connection {0} does not exist", pConCode))
            Return If(String.IsNullOrWhiteSpace(c.ConStr), DataStoreConnection, c.ConStr)
        End Function

        ''' <summary>True when the connection text is the data store's (its Data Source is the data folder).</summary>
        Friend Shared Function IsDataStore(pConnection As String) As Boolean
            If String.IsNullOrWhiteSpace(pConnection) Then Return True
            Dim m = System.Text.RegularExpressions.Regex.Match(pConnection, "Data Source\s*=\s*([^;]+)", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
            Return m.Success AndAlso String.Equals(IO.Path.GetFullPath(m.Groups(1).Value.Trim()).TrimEnd(IO.Path.DirectorySeparatorChar), StoreSettings.DataFolder.TrimEnd(IO.Path.DirectorySeparatorChar), StringComparison.OrdinalIgnoreCase)
        End Function
    End Class

End Namespace
