' Saves, restores and deletes a chart control's layout under a layout code, in either a per-code
' file or a compressed repository entry. A module-level setting picks the store, and any value
' other than Entity uses the file. The public Save, Restore and Reset methods pass the code to
' private helpers for the chosen store. Those helpers derive the file name or the repository key
' from the same code, so all three operations address the same entry. A separate pair turns a
' layout into a string and loads one back without touching either store.
Imports DevExpress.Utils.Menu
Imports DevExpress.XtraCharts
Imports DevExpress.XtraCharts.Localization
Imports DevExpress.XtraCharts.Wizard
Imports velvatix.BO
Imports velvatix.Helper
Imports System.IO
Module ChartExtentions
    ''' <summary>
    ''' Used three ways: as the subfolder under the layout folder, as the prefix of repository keys,
    ''' and as the lookup group for repository saves.
    ''' </summary>
    Private Const RF_BaseCode As String = "Charts"

    ''' <summary>
    ''' Read by all three public layout operations. It starts as LocalFile, so files are used unless
    ''' it holds Entity.
    ''' </summary>
    Private _layoutRepository As LayoutKeeper = LayoutKeeper.LocalFile

    ''' <summary>
    ''' Failures are logged and swallowed, so the caller gets no signal that nothing was stored.
    ''' </summary>
    Public Sub SaveLayout(pView As ChartControl, pLayoutCode As String)
        Try
            With pView
                Select Case _layoutRepository
                    Case LayoutKeeper.[Entity]
                        SaveLayoutToEntityDB(pView, pLayoutCode)
                    Case Else
                        SaveLayoutToFile(pView, pLayoutCode)
                End Select
            End With
        Catch ex As Exception
            TextLogger.Log(ex)
        End Try
    End Sub
    ''' <summary>
    ''' A missing file or repository entry surfaces as an exception inside the helper, which is
    ''' logged rather than thrown.
    ''' </summary>
    Public Sub RestoreLayout(pView As ChartControl, pLayoutCode As String)
        Try
            With pView
                Select Case _layoutRepository
                    Case LayoutKeeper.[Entity]
                        RestoreLayoutFromEntityDB(pView, pLayoutCode)
                    Case Else
                        RestoreLayoutFromFile(pView, pLayoutCode)
                End Select
            End With
        Catch ex As Exception
            TextLogger.Log(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Only the stored layout is removed; the chart passed in is not changed or reloaded.
    ''' </summary>
    Public Sub ResetLayout(pView As ChartControl, pLayoutCode As String)
        Try
            With pView
                Select Case _layoutRepository
                    Case LayoutKeeper.[Entity]
                        DeleteLayoutEntityDB(pLayoutCode)
                    Case Else
                        DeleteLayoutFile(pLayoutCode)
                End Select
            End With
        Catch ex As Exception
            TextLogger.Log(ex)
        End Try
    End Sub

#Region "Layout to Variable"
    ''' <summary>
    ''' Serializes the chart into memory and hands the stream to the GZip helper to produce the
    ''' string.
    ''' </summary>
    Public Function SaveLayoutToString(pView As ChartControl) As String
        Using vStream = New MemoryStream
            pView.SaveToStream(vStream)
            Return GZip.Stream2String(vStream)
        End Using
    End Function
    ''' <summary>
    ''' Null or whitespace input returns at once and leaves the chart as it is. Errors here go to a
    ''' message box, unlike the logged errors in the store-based methods.
    ''' </summary>
    Public Sub LoadFromString(pView As ChartControl, pLayoutString As String)
        If String.IsNullOrWhiteSpace(pLayoutString) Then Exit Sub

        Try
            Using vStream As MemoryStream = New MemoryStream
                ' The string is written as plain text. Flush pushes the buffered characters into
                ' the memory stream, and the rewind lets LoadFromStream read from the first byte.
                Dim w As New StreamWriter(vStream)
                w.Write(pLayoutString)
                w.Flush()
                vStream.Position = 0
                pView.LoadFromStream(vStream)
            End Using
        Catch ex As Exception
            MsgBox.ShowError(ex)
        End Try

    End Sub
#End Region

#Region "Private functions"
    ''' <summary>
    ''' Creates the Charts subfolder when it is missing, so Restore and Reset can create it too.
    ''' Example: code "Sales" gives &lt;layout folder&gt;\Charts\Sales.chart.
    ''' </summary>
    Private Function GetLayoutFileName_Base(pLayoutCode As String) As String
        Dim vFolder As String = My.Computer.FileSystem.CombinePath(FileRepository.GetLayOutFolder, RF_BaseCode)
        If Not My.Computer.FileSystem.DirectoryExists(vFolder) Then My.Computer.FileSystem.CreateDirectory(vFolder)
        Return My.Computer.FileSystem.CombinePath(FileRepository.GetLayOutFolder, String.Format("{0}\{1}.chart", RF_BaseCode, pLayoutCode))
    End Function
    Private Function GetRegistryPath_Base(pLayoutCode As String) As String
        Return String.Format("SPC Technology\Phoebus\Layouts\{0}\{1}", RF_BaseCode, pLayoutCode)
    End Function

    ''' <summary>
    ''' Example: code "Sales" gives key "Charts_Sales". Save, restore and delete all build the key
    ''' here, so they hit the same repository item.
    ''' </summary>
    Private Function Get_RFMSC_Key_Base(pLayoutCode As String) As String
        Return String.Format("{0}_{1}", RF_BaseCode, pLayoutCode)
    End Function

    'Save functions
    Private Sub SaveLayoutToFile(pView As ChartControl, pLayoutCode As String)
        Dim vFileName As String = GetLayoutFileName_Base(pLayoutCode)
        pView.SaveToFile(vFileName)
    End Sub
    Private Sub SaveLayoutToEntityDB(pView As ChartControl, pLayoutCode As String)
        Dim vStream As New MemoryStream
        pView.SaveToStream(vStream)
        ' SaveToStream leaves the position at the end, so the stream is rewound before its bytes
        ' are read for zipping.
        vStream.Position = 0
        Dim ByteArrayZiped As Byte() = GZip.Stream2ByteArray(vStream, vStream.Length)
        ' The zipped bytes are turned into a string by Compressor before storage.
        ' RestoreLayoutFromEntityDB reverses this step with Compressor.Decompress2Bytes.
        Dim pLayoutString As String = Compressor.Compress(ByteArrayZiped)

        Dim bo As New RFMSCRepository
        bo.SaveToRepositoryWithLookup(Get_RFMSC_Key_Base(pLayoutCode), pLayoutString, False, RF_BaseCode)
    End Sub

    'Restore functions
    Private Sub RestoreLayoutFromFile(pView As ChartControl, pLayoutCode As String)
        Dim vFileName As String = GetLayoutFileName_Base(pLayoutCode)
        pView.LoadFromFile(vFileName)
    End Sub
    Private Sub RestoreLayoutFromEntityDB(pView As ChartControl, pLayoutCode As String)
        Dim bo As New RFMSCRepository
        Dim s As String = bo.LoadFromRepository(Get_RFMSC_Key_Base(pLayoutCode), False)

        ' The decompressed bytes are loaded straight into the chart through a memory stream.
        Dim vBytes As Byte() = Compressor.Decompress2Bytes(s)
        Dim vStream = New MemoryStream(vBytes)

        pView.LoadFromStream(vStream)
    End Sub

    'Delete function
    Private Sub DeleteLayoutFile(pLayoutCode As String)
        ' The existence check keeps a missing file from raising an error. The file name is built
        ' twice, and each build may create the folder.
        If My.Computer.FileSystem.FileExists(GetLayoutFileName_Base(pLayoutCode)) Then My.Computer.FileSystem.DeleteFile(GetLayoutFileName_Base(pLayoutCode))
    End Sub
    Private Sub DeleteLayoutEntityDB(pLayoutCode As String)
        Dim bo As New RFMSCRepository
        bo.DeleteItem(Get_RFMSC_Key_Base(pLayoutCode))
    End Sub

#End Region
End Module
