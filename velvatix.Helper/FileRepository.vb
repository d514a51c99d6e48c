Imports System.IO

''' <summary>Where the program keeps its files.</summary>
Public Class FileRepository

    ''' <summary>A new, unused file name in the temporary folder, with the given extension.</summary>
    Public Shared Function GetTempFileName(pExtension As String) As String
        Return Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & "." & pExtension.TrimStart("."c))
    End Function

End Class
