' Saves, restores and deletes DevExpress GaugeControl layouts keyed by a layout code, plus string
' conversion for callers that store layouts themselves. The public Save, Restore and Reset calls
' dispatch on the module-level _layoutRepository. With LocalFile as set here, the Select falls to
' Case Else and writes XML to Gauges\<code>.chart under the layout folder. The Entity branch
' instead stores a compressed byte copy of the layout in the RFMSC repository under Gauges_<code>.
' Errors in the public dispatchers are logged and swallowed.
Imports System.Data.SqlClient
Imports System.IO
Imports velvatix.BO
Imports velvatix.Helper
Imports DevExpress.XtraGauges.Win

Namespace Extensions
Module GaugeExtentions
#Region "Declarations"
    Private Const RF_BaseCode As String = "Gauges"
    ''' <summary>
    ''' Chooses the store for SaveLayout, RestoreLayout and ResetLayout: only Entity takes the
    ''' repository path, and any other value uses files.
    ''' </summary>
    Private _layoutRepository As LayoutKeeper = LayoutKeeper.LocalFile
#End Region

    Public Sub SaveLayout(ByVal pView As GaugeControl, ByVal pLayoutCode As String)
        Try
            Select Case _layoutRepository
                Case LayoutKeeper.Entity
                    SaveLayoutToEntityDB(pView, pLayoutCode)
                Case Else
                    SaveLayoutToFile(pView, pLayoutCode)
            End Select
        Catch ex As Exception
            TextLogger.Log(ex)
        End Try

    End Sub

    Public Sub RestoreLayout(ByVal pView As GaugeControl, ByVal pLayoutCode As String)
        Try
            Select Case _layoutRepository
                Case LayoutKeeper.Entity
                    RestoreLayoutFromEntityDB(pView, pLayoutCode)
                Case Else
                    RestoreLayoutFromFile(pView, pLayoutCode)
            End Select
        Catch ex As Exception
            TextLogger.Log(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Removes only the stored copy. The control's current layout is not changed, and pView is not
    ''' used.
    ''' </summary>
    Public Sub ResetLayout(ByVal pView As GaugeControl, ByVal pLayoutCode As String)
        Try
            Select Case _layoutRepository

                Case LayoutKeeper.Entity
                    DeleteLayoutEntityDB(pLayoutCode)
                Case Else
                    DeleteLayoutFile(pLayoutCode)
            End Select
        Catch ex As Exception
            TextLogger.Log(ex)
        End Try
    End Sub

    Public Function SaveLayoutToString(ByVal pView As GaugeControl) As String
        Using stream As System.IO.MemoryStream = New MemoryStream()
            pView.SaveLayoutToStream(stream)
            Return GZip.Stream2String(stream)
        End Using
    End Function

    Public Sub LoadFromString(ByVal pView As GaugeControl, ByVal pLayoutString As String)


        ' Blank input is ignored. The text is written into a stream with a StreamWriter, flushed
        ' and rewound to position 0 so the control reads from the start. Failures are shown to the
        ' user rather than logged.
        If String.IsNullOrWhiteSpace(pLayoutString) Then Exit Sub

        Try
            Dim layoutStream = New MemoryStream
            Try
                Dim streamWriter As New StreamWriter(layoutStream)
                streamWriter.Write(pLayoutString)
                streamWriter.Flush()
                layoutStream.Position = 0
                pView.RestoreLayoutFromStream(layoutStream)
            Finally
                If layoutStream IsNot Nothing Then
                    layoutStream.Dispose()
                End If
            End Try
        Catch ex As Exception
            MsgBox.ShowError(ex)
        End Try

    End Sub

    Private Function GetLayoutFileName_Base(ByVal pLayoutCode As String) As String

        ' Creates the Gauges folder if needed, so even the exists check in DeleteLayoutFile can
        ' create it. For example, code Main gives <layout folder>\Gauges\Main.chart.
        Dim path = My.Computer.FileSystem.CombinePath(FileRepository.GetLayOutFolder(), RF_BaseCode)
        If Not My.Computer.FileSystem.DirectoryExists(path) Then My.Computer.FileSystem.CreateDirectory(path)
        Return My.Computer.FileSystem.CombinePath(FileRepository.GetLayOutFolder(), String.Format("{0}\{1}.chart", RF_BaseCode, pLayoutCode))
    End Function

    Private Function GetRegistryPath_Base(ByVal pLayoutCode As String) As String
        Return String.Format("SPC Technology\Phoebus\Layouts\{0}\{1}", RF_BaseCode, pLayoutCode)
    End Function

    Private Function Get_RFMSC_Key_Base(ByVal pLayoutCode As String) As String
        Return String.Format("{0}_{1}", RF_BaseCode, pLayoutCode)
    End Function

    Private Sub SaveLayoutToFile(ByVal pView As GaugeControl, ByVal pLayoutCode As String)
        Dim FileName = GetLayoutFileName_Base(pLayoutCode)
        pView.SaveLayoutToXml(FileName)
    End Sub

    Private Sub SaveLayoutToEntityDB(ByVal pView As GaugeControl, ByVal pLayoutCode As String)
        Dim stream As New MemoryStream
        pView.SaveLayoutToStream(stream)
        ' SaveLayoutToStream leaves the position at the end. Rewinding lets the whole stream
        ' length be copied into the byte array before compression.
        stream.Position = 0
        Dim ar = GZip.Stream2ByteArray(stream, CInt(stream.Length))
        Dim s As String = Compressor.Compress(ar)

        Dim RFMSCRepo As New RFMSCRepository()
        ' Stored under Gauges_<code> with Gauges passed as the lookup argument.
        ' RestoreLayoutFromEntityDB and DeleteLayoutEntityDB build the same key.
        RFMSCRepo.SaveToRepositoryWithLookup(Get_RFMSC_Key_Base(pLayoutCode), s, False, RF_BaseCode)
    End Sub

    Private Sub RestoreLayoutFromFile(ByVal pView As GaugeControl, ByVal pLayoutCode As String)
        Dim FileName = GetLayoutFileName_Base(pLayoutCode)
        pView.RestoreLayoutFromXml(FileName)
    End Sub

    Private Sub RestoreLayoutFromEntityDB(ByVal pView As GaugeControl, ByVal pLayoutCode As String)
        Dim RFMSCRepo As New RFMSCRepository()
        Dim s = RFMSCRepo.LoadFromRepository(Get_RFMSC_Key_Base(pLayoutCode), False)
        ' Decompress2Bytes is the byte-array counterpart of the Compress call in
        ' SaveLayoutToEntityDB, so the stored text must come from that method.
        Dim ar = Compressor.Decompress2Bytes(s)

        Dim stream As New MemoryStream(ar)
        pView.RestoreLayoutFromStream(stream)
    End Sub

    Private Sub DeleteLayoutFile(ByVal pLayoutCode As String)
        If My.Computer.FileSystem.FileExists(GetLayoutFileName_Base(pLayoutCode)) Then
            My.Computer.FileSystem.DeleteFile(GetLayoutFileName_Base(pLayoutCode))
        End If
    End Sub

    Private Sub DeleteLayoutEntityDB(ByVal pLayoutCode As String)
        Dim RFMSCRepo As New RFMSCRepository()
        RFMSCRepo.DeleteItem(Get_RFMSC_Key_Base(pLayoutCode))
    End Sub

End Module
End Namespace
