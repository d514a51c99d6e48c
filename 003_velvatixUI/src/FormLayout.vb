' Persists DevExpress LayoutControl arrangements per layout code to one of three stores. These are
' an XML file at Form\<code>.layout, the registry via RegRepository, or the RFMSC repository under
' Form_<code>. The shared _layoutRepository picks the store; since it starts at NA, the Select
' statements fall to Case Else and use the RFMSC repository. Each save and restore first applies
' SetSerializationOption, so both sides serialise the same parts of the layout. All restores then
' pass through RestoreLayoutFromString.
Imports System.Data.SqlClient
Imports System.IO
Imports DevExpress.XtraLayout
Imports velvatix.BO
Imports velvatix.Helper

Public Class FormLayout
    Public Const RF_BaseCode As String = "Form"

    ''' <summary>
    ''' NA, like any value other than LocalFile or Registry, selects the RFMSC repository in
    ''' SaveLayout, RestoreLayout and ResetLayout.
    ''' </summary>
    Private Shared _layoutRepository As LayoutKeeper = LayoutKeeper.NA

    Private Shared Sub SetSerializationOption(ByVal pView As LayoutControl)
        ' Makes saved layouts carry captions, texts, appearances, padding and spacing, and makes
        ' restores apply them. DiscardOldItems drops items in the control that the restored layout
        ' does not contain.
        With pView.OptionsSerialization
            .DiscardOldItems = True
            .RestoreAppearanceItemCaption = True
            .RestoreAppearanceTabPage = True
            .RestoreGroupPadding = True
            .RestoreGroupSpacing = True
            .RestoreLayoutGroupAppearanceGroup = True
            .RestoreLayoutItemCustomizationFormText = True
            .RestoreLayoutItemPadding = True
            .RestoreLayoutItemSpacing = True
            .RestoreLayoutItemText = True
            .RestoreRootGroupPadding = True
            .RestoreRootGroupSpacing = True
            .RestoreTabbedGroupPadding = True
            .RestoreTabbedGroupSpacing = True
            .RestoreTextToControlDistance = True
        End With
    End Sub


    Public Shared Sub SaveLayout(ByVal pView As LayoutControl, ByVal pLayoutCode As String)
        Try
            ' Options are set even when the code is empty, which then skips the save.
            SetSerializationOption(pView)
            If String.IsNullOrEmpty(pLayoutCode) Then Exit Sub

            Select Case _layoutRepository
                Case LayoutKeeper.LocalFile
                    SaveLayoutToFile(pView, pLayoutCode)
                Case LayoutKeeper.Registry
                    SaveLayoutToRegistry(pView, pLayoutCode)
                Case Else
                    SaveLayoutToEntityDB(pView, pLayoutCode)

            End Select
        Catch ex As Exception
            TextLogger.Log(ex)
        End Try
    End Sub

    Public Shared Sub RestoreLayout(ByVal pView As LayoutControl, ByVal pLayoutCode As String)
        Try
            SetSerializationOption(pView)
            If String.IsNullOrEmpty(pLayoutCode) Then Exit Sub
            Select Case _layoutRepository
                Case LayoutKeeper.LocalFile
                    RestoreLayoutFromFile(pView, pLayoutCode)
                Case LayoutKeeper.Registry
                    RestoreLayoutFromRegistry(pView, pLayoutCode)
                Case Else
                    RestoreLayoutFromEntityDB(pView, pLayoutCode)
            End Select
        Catch ex As Exception
            TextLogger.Log(ex)
        End Try
    End Sub

    Public Shared Sub ResetLayout(ByVal pView As LayoutControl, ByVal pLayoutCode As String)
        Try
            Select Case _layoutRepository
                Case LayoutKeeper.LocalFile
                    DeleteLayoutFile(pLayoutCode)

                Case LayoutKeeper.Registry
                    DeleteLayoutRegistry(pLayoutCode)

                Case Else
                    DeleteLayoutEntityDB(pLayoutCode)

            End Select
        Catch ex As Exception
            TextLogger.Log(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Checks the RFMSC repository under Form_&lt;code&gt;, whatever store _layoutRepository
    ''' selects.
    ''' </summary>
    Public Shared Function LayoutExistsOnServer(ByVal pLayoutCode As String) As Boolean
        Dim repo As New RFMSCRepository()
        Return repo.DataExists(Get_RFMSC_Key_Base(pLayoutCode))
    End Function

    Public Shared Function SaveLayoutToString(ByVal pView As LayoutControl) As String
        SetSerializationOption(pView)
        Using stream As System.IO.MemoryStream = New MemoryStream()
            pView.SaveLayoutToStream(stream)
            Return GZip.Stream2String(stream)
        End Using
    End Function

    Public Shared Sub RestoreLayoutFromString(ByVal pView As LayoutControl, ByVal pLayoutString As String)
        ' Blank text is skipped, so an empty registry value written by DeleteLayoutRegistry
        ' restores nothing. Otherwise the text goes into a stream through a StreamWriter, then is
        ' flushed and rewound to position 0 so the control reads it from the start.
        If String.IsNullOrWhiteSpace(pLayoutString) Then Exit Sub
        SetSerializationOption(pView)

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

    End Sub

    Private Shared Sub SaveLayoutToRegistry(ByVal pView As LayoutControl, ByVal pLayoutCode As String)
        ' Kept as text under the layout code, where RestoreLayoutFromRegistry and DeleteLayoutRegistry look.
        Dim rr As New RegRepository
        rr.SaveToRepository(pLayoutCode, SaveLayoutToString(pView), False)
    End Sub

    ''' <summary>
    ''' Public so callers can locate the file; it creates the Form folder on first use. For example,
    ''' code Orders gives &lt;layout folder&gt;\Form\Orders.layout.
    ''' </summary>
    Public Shared Function GetLayoutFileName_Base(ByVal pLayoutCode As String) As String
        Dim path = My.Computer.FileSystem.CombinePath(FileRepository.GetLayOutFolder(), RF_BaseCode)
        If Not My.Computer.FileSystem.DirectoryExists(path) Then My.Computer.FileSystem.CreateDirectory(path)
        Return My.Computer.FileSystem.CombinePath(FileRepository.GetLayOutFolder(), String.Format("{0}\{1}.layout", RF_BaseCode, pLayoutCode))
    End Function

    Private Shared Function Get_RFMSC_Key_Base(ByVal pLayoutCode As String) As String
        Return String.Format("{0}_{1}", RF_BaseCode, pLayoutCode)
    End Function

    Private Shared Sub SaveLayoutToFile(ByVal pView As LayoutControl, ByVal pLayoutCode As String)
        Dim FileName = GetLayoutFileName_Base(pLayoutCode)
        pView.SaveLayoutToXml(FileName)
    End Sub

    Private Shared Sub SaveLayoutToEntityDB(ByVal pView As LayoutControl, ByVal pLayoutCode As String)
        ' The layout is turned into a string first, then Compressor.Compress takes that string.
        ' RestoreLayoutFromEntityDB calls Decompress on the stored text before restoring.
        Dim s = SaveLayoutToString(pView)
        Dim Layout_str = Compressor.Compress(s)
        Dim RFMSCRepo As New RFMSCRepository()
        RFMSCRepo.SaveToRepositoryWithLookup(Get_RFMSC_Key_Base(pLayoutCode), Layout_str, False, RF_BaseCode)
    End Sub

    Private Shared Sub RestoreLayoutFromFile(ByVal pView As LayoutControl, ByVal pLayoutCode As String)
        ' Each restore helper catches its own errors. RestoreLayout's catch therefore only sees
        ' failures from SetSerializationOption or the dispatch itself.
        Try
            Dim FileName = GetLayoutFileName_Base(pLayoutCode)
            ' The file written by SaveLayoutToXml is read back as text and restored through the
            ' stream path, not through RestoreLayoutFromXml.
            Dim s = My.Computer.FileSystem.ReadAllText(FileName)
            RestoreLayoutFromString(pView, s)
        Catch ex As Exception
            TextLogger.Log(ex)
        End Try
    End Sub

    Private Shared Sub RestoreLayoutFromRegistry(ByVal pView As LayoutControl, ByVal pLayoutCode As String)
        Try
            Dim rr As New RegRepository
            ' Reads the value stored under the bare layout code, without the Form_ prefix used for
            ' the repository.
            Dim s = rr.LoadFromRepository(pLayoutCode, False)
            RestoreLayoutFromString(pView, s)
        Catch ex As Exception
            TextLogger.Log(ex)
        End Try
    End Sub

    Private Shared Sub RestoreLayoutFromEntityDB(ByVal pView As LayoutControl, ByVal pLayoutCode As String)
        Try
            Dim RFMSCRepo As New RFMSCRepository()
            Dim Layout_str = RFMSCRepo.LoadFromRepository(Get_RFMSC_Key_Base(pLayoutCode), False)
            Dim _str = Compressor.Decompress(Layout_str)
            RestoreLayoutFromString(pView, _str)
        Catch ex As Exception
            TextLogger.Log(ex)
        End Try
    End Sub

    Private Shared Sub DeleteLayoutFile(ByVal pLayoutCode As String)
        If My.Computer.FileSystem.FileExists(GetLayoutFileName_Base(pLayoutCode)) Then
            My.Computer.FileSystem.DeleteFile(GetLayoutFileName_Base(pLayoutCode))
        End If
    End Sub

    Private Shared Sub DeleteLayoutRegistry(ByVal pLayoutCode As String)
        Try
            Dim rr As New RegRepository()
            ' Clearing writes an empty string instead of removing the value;
            ' RestoreLayoutFromString then ignores it.
            rr.SaveToRepository(pLayoutCode, String.Empty, False)
        Catch ex As Exception
            TextLogger.Log(ex)
        End Try
    End Sub

    Private Shared Sub DeleteLayoutEntityDB(ByVal pLayoutCode As String)
        Dim RFMSCRepo As New RFMSCRepository()
        RFMSCRepo.DeleteItem(Get_RFMSC_Key_Base(pLayoutCode))
    End Sub

End Class
