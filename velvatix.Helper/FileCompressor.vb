Imports System.IO
Imports System.IO.Compression

''' <summary>Zip archives.</summary>
Public Class FileCompressor

    ''' <summary>Extracts the whole archive into a new temporary folder and returns that folder.</summary>
    Public Shared Function UnZipOneFile(pZipFileName As String) As String
        Dim _folder = Path.Combine(Path.GetTempPath(), Path.GetFileNameWithoutExtension(pZipFileName) & "_" & Guid.NewGuid().ToString("N"))
        ZipFile.ExtractToDirectory(pZipFileName, _folder)
        Return _folder
    End Function

End Class
