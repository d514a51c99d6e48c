''' <summary>Asks the user for file names.</summary>
Public NotInheritable Class FileName
    Private Sub New()
    End Sub

    ''' <summary>A file to read: pFilter describes the files ("Image file"), pPattern gives their pattern ("*.png", or more
    ''' filter pairs "*.dlo|Layout|*.layout"); empty when the user cancels.</summary>
    Public Shared Function AskImportFileName(pFilter As String, pPattern As String, pTitle As String, Optional pInitialFile As String = "") As String
        Return New UIServices.WinFormFileUploader().AskImportFileName(pFilter, pPattern, pTitle, pInitialFile)
    End Function

    ''' <summary>Files to upload (several may be chosen); an empty array when the user cancels.</summary>
    Public Shared Function AskUploadFileNames(pTitle As String) As String()
        Using _dlg As New OpenFileDialog
            _dlg.Title = pTitle
            _dlg.Multiselect = True
            _dlg.CheckFileExists = True
            If _dlg.ShowDialog() = DialogResult.OK Then Return _dlg.FileNames
        End Using
        Return New String() {}
    End Function

    ''' <summary>A file to write (any type); empty when the user cancels.</summary>
    Public Shared Function AskSaveAsFileName(pTitle As String) As String
        Return AskSaveAsFile("All files (*.*)|*.*", pTitle, String.Empty)
    End Function

    ''' <summary>A file to write: pFilter is a dialog filter ("Tile files (*.tile)|*.tile"); empty when the user cancels.</summary>
    Public Shared Function AskSaveAsFile(pFilter As String, pTitle As String, Optional pInitialFile As String = "") As String
        Using _dlg As New SaveFileDialog
            _dlg.Title = pTitle
            _dlg.Filter = If(String.IsNullOrEmpty(pFilter), "All files (*.*)|*.*", pFilter)
            _dlg.OverwritePrompt = True
            If Not String.IsNullOrEmpty(pInitialFile) Then _dlg.FileName = pInitialFile
            If _dlg.ShowDialog() = DialogResult.OK Then Return _dlg.FileName
        End Using
        Return String.Empty
    End Function
End Class
