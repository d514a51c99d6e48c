Namespace UIServices

    ''' <summary>Asks the user for files to read.</summary>
    Public Interface IFileUploader
        Function AskImportFileName(pFilter As String, pPattern As String, pTitle As String, pInitialFile As String) As String
    End Interface

    ''' <summary>The registry of the file uploader; without one, no file is chosen.</summary>
    Public NotInheritable Class FileUploadService
        Private Shared _service As IFileUploader

        Private Sub New()
        End Sub

        Public Shared Sub RegisterUIService(pService As IFileUploader)
            _service = pService
        End Sub

        ''' <summary>The chosen file's full name, or an empty string when the user cancels.</summary>
        Public Shared Function AskImportFileName(pFilter As String, pPattern As String, pTitle As String, pInitialFile As String) As String
            If _service Is Nothing Then Return String.Empty
            Return _service.AskImportFileName(pFilter, pPattern, pTitle, pInitialFile)
        End Function
    End Class

    ''' <summary>The WinForms file uploader: an open-file dialog.</summary>
    Public Class WinFormFileUploader
        Implements IFileUploader

        ''' <summary>pFilter is the description ("Help file (*.hmxz)") and pPattern the file pattern ("*.hmxz").</summary>
        Public Function AskImportFileName(pFilter As String, pPattern As String, pTitle As String, pInitialFile As String) As String Implements IFileUploader.AskImportFileName
            Using _dlg As New OpenFileDialog
                _dlg.Title = pTitle
                _dlg.Filter = String.Format("{0}|{1}", pFilter, If(String.IsNullOrEmpty(pPattern), "*.*", pPattern))
                _dlg.CheckFileExists = True
                If Not String.IsNullOrEmpty(pInitialFile) Then _dlg.FileName = pInitialFile
                If _dlg.ShowDialog() = DialogResult.OK Then Return _dlg.FileName
            End Using
            Return String.Empty
        End Function
    End Class

End Namespace
