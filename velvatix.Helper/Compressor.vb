Imports System.IO
Imports System.IO.Compression
Imports System.Runtime.CompilerServices
Imports System.Text

''' <summary>Texts and bytes kept compressed as text: GZip, then base64.</summary>
Public Module Compressor

    ''' <summary>The text (UTF-8) compressed, as base64.</summary>
    <Extension()>
    Public Function Compress(pText As String) As String
        Return Compress(Encoding.UTF8.GetBytes(If(pText, String.Empty)))
    End Function

    ''' <summary>The bytes compressed, as base64.</summary>
    <Extension()>
    Public Function Compress(pBytes As Byte()) As String
        Using _out As New MemoryStream()
            Using _zip As New GZipStream(_out, CompressionMode.Compress, True)
                If pBytes IsNot Nothing Then _zip.Write(pBytes, 0, pBytes.Length)
            End Using
            Return Convert.ToBase64String(_out.ToArray())
        End Using
    End Function

    ''' <summary>The text of a compressed text; a text that is not compressed comes back as it is.</summary>
    <Extension()>
    Public Function Decompress(pText As String) As String
        If Not IsCompressedString(pText) Then Return If(pText, String.Empty)
        Return Encoding.UTF8.GetString(Decompress2Bytes(pText))
    End Function

    ''' <summary>The bytes of a compressed text.</summary>
    <Extension()>
    Public Function Decompress2Bytes(pText As String) As Byte()
        If String.IsNullOrEmpty(pText) Then Return New Byte() {}
        Using _in As New MemoryStream(Convert.FromBase64String(pText.Trim()))
            Using _zip As New GZipStream(_in, CompressionMode.Decompress)
                Using _out As New MemoryStream()
                    _zip.CopyTo(_out)
                    Return _out.ToArray()
                End Using
            End Using
        End Using
    End Function

    ''' <summary>True when the text is base64 of GZip data (as Compress writes).</summary>
    <Extension()>
    Public Function IsCompressedString(pText As String) As Boolean
        If String.IsNullOrWhiteSpace(pText) OrElse pText.Trim().Length Mod 4 <> 0 Then Return False
        Try
            Dim _bytes = Convert.FromBase64String(pText.Trim())
            Return _bytes.Length > 2 AndAlso _bytes(0) = &H1F AndAlso _bytes(1) = &H8B
        Catch ex As FormatException
            Return False
        End Try
    End Function

End Module

''' <summary>Reads streams as text or bytes.</summary>
Public NotInheritable Class GZip
    Private Sub New()
    End Sub

    ''' <summary>The whole stream as UTF-8 text, read from its start whatever its position.</summary>
    Public Shared Function Stream2String(pStream As Stream) As String
        If pStream Is Nothing Then Return String.Empty
        ' A memory stream is read whole through a copy, so that its own position is left as it is.
        Dim _source As Stream = If(TypeOf pStream Is MemoryStream, New MemoryStream(DirectCast(pStream, MemoryStream).ToArray()), pStream)
        If _source.CanSeek Then _source.Position = 0
        ' The reader drops a byte order mark, so the text can be read back as XML.
        Using _reader As New StreamReader(_source, Encoding.UTF8, True, 4096, True)
            Return _reader.ReadToEnd()
        End Using
    End Function

    ''' <summary>The first pLength bytes of the stream, read from its start.</summary>
    Public Shared Function Stream2ByteArray(pStream As Stream, pLength As Integer) As Byte()
        If pStream Is Nothing Then Return New Byte() {}
        If pStream.CanSeek Then pStream.Position = 0
        Dim _bytes(pLength - 1) As Byte
        Dim _read = 0
        While _read < pLength
            Dim _n = pStream.Read(_bytes, _read, pLength - _read)
            If _n <= 0 Then Exit While
            _read += _n
        End While
        If _read < pLength Then ReDim Preserve _bytes(_read - 1)
        Return _bytes
    End Function
End Class
