Imports System.Drawing
Imports System.IO

Namespace BO

    ''' <summary>
    ''' The program's images by name: &lt;name&gt;.png (or .ico/.jpg/.gif) in the "images" folder of the data folder or
    ''' beside the program. Loaded images are kept for the next call.
    ''' </summary>
    Public NotInheritable Class ResourceProxy
        Private Shared ReadOnly _cache As New Dictionary(Of String, Image)(StringComparer.OrdinalIgnoreCase)

        Private Sub New()
        End Sub

        Public Shared Function GetImg(pName As String) As Image
            Return GetImg(pName, Nothing)
        End Function

        ''' <summary>The named image, or pFallback when there is none.</summary>
        Public Shared Function GetImg(pName As String, pFallback As Image) As Image
            If String.IsNullOrEmpty(pName) Then Return pFallback
            SyncLock _cache
                Dim _img As Image = Nothing
                If _cache.TryGetValue(pName, _img) Then Return If(_img, pFallback)
                For Each _folder In {Path.Combine(StoreSettings.DataFolder, "images"), Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "images")}
                    For Each _ext In {".png", ".ico", ".jpg", ".gif", ".bmp"}
                        Dim _file = Path.Combine(_folder, pName & _ext)
                        If File.Exists(_file) Then
                            Using _fs = File.OpenRead(_file)
                                _img = New Bitmap(Image.FromStream(_fs))
                            End Using
                            _cache(pName) = _img
                            Return _img
                        End If
                    Next
                Next
                _cache(pName) = Nothing
                Return pFallback
            End SyncLock
        End Function
    End Class

End Namespace
